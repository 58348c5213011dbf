' Maps one row of the dbo.M_RegistoDisciplinar table to an object through SubSonic's ActiveRecord
' base class, so each property reads or writes a named column value that the base class holds. The
' table layout is built once into a shared schema and registered with the provider named
' SubSonicProvider. All four constructors, the Schema property and CreateQuery pass through that
' build step before touching columns. Nullable integer and date columns are exposed as
' non-nullable values with a sentinel (0 or 1 January 1900) plus a companion HasValue flag. The
' shared Insert and Update helpers fill a fresh instance from arguments and save it under the
' current user's name. The Columns structure and the typed column accessors let other code name
' columns without repeating string literals.
Imports System.Xml.Serialization
Imports SubSonic
Namespace DAL
    ''' <summary>
    ''' Serializable for runtime serialization; XML serialization follows the XmlAttribute and
    ''' XmlIgnore markers on the properties, so each column value becomes an attribute and the
    ''' HasValue flags are left out.
    ''' </summary>
    <Serializable()>
    Public Class RegistoDisciplinar
        Inherits ActiveRecord(Of RegistoDisciplinar)

#Region "Constructors"
        ''' <summary>
        ''' Creates an unsaved record. The schema is ensured first because SetDefaults and later
        ''' column access read it, then schema defaults are applied, and MarkNew flags the instance
        ''' so a later Save inserts rather than updates.
        ''' </summary>
        Public Sub New()
            SetSQLProps()
            InitSetDefaults()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Unlike the parameterless constructor, SetDefaults is never called here. With False the
        ''' columns start with no defaults at all; with True ForceDefaults is used instead. Either
        ''' way the record is flagged new.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            SetSQLProps()
            If useDatabaseDefaults Then
                ForceDefaults()
            End If
            MarkNew()
        End Sub

        ''' <summary>
        ''' Shared call site for SetDefaults, used by every constructor except the one taking
        ''' useDatabaseDefaults.
        ''' </summary>
        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub

        ''' <summary>
        ''' Loads an existing row by its primary key value after defaults are set. MarkNew is not
        ''' called, so the instance's new or existing state is left to what LoadByKey establishes.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads the row where the named column equals columnValue. Pass the strings from the
        ''' Columns structure, since they hold the same spelling as the ColumnName values set in
        ''' GetTableSchema (FK_Aluno, not Fk_Aluno).
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Shared so that Schema, the typed column accessors and CreateQuery can trigger schema
        ''' setup without an instance. It only delegates to GetTableSchema, which does no work once
        ''' the schema is initialized.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            GetTableSchema()
        End Sub

#End Region

#Region "Schema and Query Accessor"
        ''' <summary>
        ''' Returns the shared table definition, building it on first access. Code that only needs
        ''' column metadata or a query can therefore use it before any record has been constructed.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                ' BaseSchema is the shared slot that GetTableSchema fills, so the build only runs
                ' when no schema has been stored yet.
                If BaseSchema Is Nothing Then
                    SetSQLProps()
                End If
                Return BaseSchema
            End Get
        End Property

        ''' <summary>
        ''' Builds the column list once per type, guarded by IsSchemaInitialized, then publishes it
        ''' as BaseSchema and to the provider. The order of the Columns.Add calls fixes each
        ''' column's index. The typed column properties read Schema.Columns(0) through
        ''' Schema.Columns(15) by position, so inserting, removing or reordering a column here means
        ''' renumbering those accessors.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim tblSchema As TableSchema.Table = New TableSchema.Table("M_RegistoDisciplinar", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                tblSchema.Columns = New TableSchema.TableColumnCollection()
                tblSchema.SchemaName = "dbo"
                'columns

                Dim colvarPk_RegistoDisciplinar As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' Identity key: AutoIncrement tells the base class that the database supplies the
                ' value on insert, so new records leave Pk_RegistoDisciplinar unset.
                colvarPk_RegistoDisciplinar.ColumnName = "PK_RegistoDisciplinar"
                colvarPk_RegistoDisciplinar.DataType = DbType.Int32
                ' MaxLength stays 0 for the Int32 and DateTime columns; only the AnsiString
                ' columns below carry a length.
                colvarPk_RegistoDisciplinar.MaxLength = 0
                colvarPk_RegistoDisciplinar.AutoIncrement = True
                colvarPk_RegistoDisciplinar.IsNullable = False
                colvarPk_RegistoDisciplinar.IsPrimaryKey = True
                colvarPk_RegistoDisciplinar.IsForeignKey = False
                colvarPk_RegistoDisciplinar.IsReadOnly = False
                tblSchema.Columns.Add(colvarPk_RegistoDisciplinar)

                Dim colvarFk_Escola As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' FK_Escola and the other FK_ columns are nullable Int32 with IsForeignKey False,
                ' so this schema declares no relationships for them. Each is exposed as an Integer
                ' property paired with a HasValue flag.
                colvarFk_Escola.ColumnName = "FK_Escola"
                colvarFk_Escola.DataType = DbType.Int32
                colvarFk_Escola.MaxLength = 0
                colvarFk_Escola.AutoIncrement = False
                colvarFk_Escola.IsNullable = True
                colvarFk_Escola.IsPrimaryKey = False
                colvarFk_Escola.IsForeignKey = False
                colvarFk_Escola.IsReadOnly = False
                tblSchema.Columns.Add(colvarFk_Escola)

                Dim colvarFk_Aluno As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarFk_Aluno.ColumnName = "FK_Aluno"
                colvarFk_Aluno.DataType = DbType.Int32
                colvarFk_Aluno.MaxLength = 0
                colvarFk_Aluno.AutoIncrement = False
                colvarFk_Aluno.IsNullable = True
                colvarFk_Aluno.IsPrimaryKey = False
                colvarFk_Aluno.IsForeignKey = False
                colvarFk_Aluno.IsReadOnly = False
                tblSchema.Columns.Add(colvarFk_Aluno)

                Dim colvarFk_Turma As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarFk_Turma.ColumnName = "FK_Turma"
                colvarFk_Turma.DataType = DbType.Int32
                colvarFk_Turma.MaxLength = 0
                colvarFk_Turma.AutoIncrement = False
                colvarFk_Turma.IsNullable = True
                colvarFk_Turma.IsPrimaryKey = False
                colvarFk_Turma.IsForeignKey = False
                colvarFk_Turma.IsReadOnly = False
                tblSchema.Columns.Add(colvarFk_Turma)

                Dim colvarFk_Matricula As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarFk_Matricula.ColumnName = "FK_Matricula"
                colvarFk_Matricula.DataType = DbType.Int32
                colvarFk_Matricula.MaxLength = 0
                colvarFk_Matricula.AutoIncrement = False
                colvarFk_Matricula.IsNullable = True
                colvarFk_Matricula.IsPrimaryKey = False
                colvarFk_Matricula.IsForeignKey = False
                colvarFk_Matricula.IsReadOnly = False
                tblSchema.Columns.Add(colvarFk_Matricula)

                Dim colvarDataOcorrencia As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' Nullable DateTime: the DataOcorrencia property maps a database null to 1 January
                ' 1900 rather than failing, and DataOcorrenciaHasValue reports whether a real
                ' value is stored.
                colvarDataOcorrencia.ColumnName = "DataOcorrencia"
                colvarDataOcorrencia.DataType = DbType.DateTime
                colvarDataOcorrencia.MaxLength = 0
                colvarDataOcorrencia.AutoIncrement = False
                colvarDataOcorrencia.IsNullable = True
                colvarDataOcorrencia.IsPrimaryKey = False
                colvarDataOcorrencia.IsForeignKey = False
                colvarDataOcorrencia.IsReadOnly = False
                tblSchema.Columns.Add(colvarDataOcorrencia)

                Dim colvarFk_MotivoDisciplinar As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarFk_MotivoDisciplinar.ColumnName = "FK_MotivoDisciplinar"
                colvarFk_MotivoDisciplinar.DataType = DbType.Int32
                colvarFk_MotivoDisciplinar.MaxLength = 0
                colvarFk_MotivoDisciplinar.AutoIncrement = False
                colvarFk_MotivoDisciplinar.IsNullable = True
                colvarFk_MotivoDisciplinar.IsPrimaryKey = False
                colvarFk_MotivoDisciplinar.IsForeignKey = False
                colvarFk_MotivoDisciplinar.IsReadOnly = False
                tblSchema.Columns.Add(colvarFk_MotivoDisciplinar)

                Dim colvarNumProcessoDisciplinar As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' Non-Unicode string of up to 255 characters. The NumProcessoDisciplinar property
                ' passes values straight to SetColumnValue, so this class itself does not check
                ' length before a save.
                colvarNumProcessoDisciplinar.ColumnName = "NumProcessoDisciplinar"
                colvarNumProcessoDisciplinar.DataType = DbType.AnsiString
                colvarNumProcessoDisciplinar.MaxLength = 255
                colvarNumProcessoDisciplinar.AutoIncrement = False
                colvarNumProcessoDisciplinar.IsNullable = True
                colvarNumProcessoDisciplinar.IsPrimaryKey = False
                colvarNumProcessoDisciplinar.IsForeignKey = False
                colvarNumProcessoDisciplinar.IsReadOnly = False
                tblSchema.Columns.Add(colvarNumProcessoDisciplinar)

                Dim colvarFk_PenaDisciplinar As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarFk_PenaDisciplinar.ColumnName = "FK_PenaDisciplinar"
                colvarFk_PenaDisciplinar.DataType = DbType.Int32
                colvarFk_PenaDisciplinar.MaxLength = 0
                colvarFk_PenaDisciplinar.AutoIncrement = False
                colvarFk_PenaDisciplinar.IsNullable = True
                colvarFk_PenaDisciplinar.IsPrimaryKey = False
                colvarFk_PenaDisciplinar.IsForeignKey = False
                colvarFk_PenaDisciplinar.IsReadOnly = False
                tblSchema.Columns.Add(colvarFk_PenaDisciplinar)

                Dim colvarDataPena As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarDataPena.ColumnName = "DataPena"
                colvarDataPena.DataType = DbType.DateTime
                colvarDataPena.MaxLength = 0
                colvarDataPena.AutoIncrement = False
                colvarDataPena.IsNullable = True
                colvarDataPena.IsPrimaryKey = False
                colvarDataPena.IsForeignKey = False
                colvarDataPena.IsReadOnly = False
                tblSchema.Columns.Add(colvarDataPena)

                Dim colvarObservacoes As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' Integer.MaxValue marks an unbounded text column; ObsMedida is declared the same
                ' way below.
                colvarObservacoes.ColumnName = "Observacoes"
                colvarObservacoes.DataType = DbType.AnsiString
                colvarObservacoes.MaxLength = Integer.MaxValue
                colvarObservacoes.AutoIncrement = False
                colvarObservacoes.IsNullable = True
                colvarObservacoes.IsPrimaryKey = False
                colvarObservacoes.IsForeignKey = False
                colvarObservacoes.IsReadOnly = False
                tblSchema.Columns.Add(colvarObservacoes)

                Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' The CreatedOn, CreatedBy, ModifiedOn and ModifiedBy columns are ordinary
                ' writable nullable columns in this schema. The Insert and Update helpers set them
                ' from their arguments like any other field.
                colvarCreatedOn.ColumnName = "CreatedOn"
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                tblSchema.Columns.Add(colvarCreatedOn)

                Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' CreatedBy and ModifiedBy are limited to 50 non-Unicode characters, shorter than
                ' NumProcessoDisciplinar's 255.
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
                colvarModifiedOn.ColumnName = "ModifiedOn"
                colvarModifiedOn.DataType = DbType.DateTime
                colvarModifiedOn.MaxLength = 0
                colvarModifiedOn.AutoIncrement = False
                colvarModifiedOn.IsNullable = True
                colvarModifiedOn.IsPrimaryKey = False
                colvarModifiedOn.IsForeignKey = False
                colvarModifiedOn.IsReadOnly = False
                tblSchema.Columns.Add(colvarModifiedOn)

                Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 50
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                tblSchema.Columns.Add(colvarModifiedBy)

                Dim colvarObsMedida As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarObsMedida.ColumnName = "ObsMedida"
                colvarObsMedida.DataType = DbType.AnsiString
                colvarObsMedida.MaxLength = Integer.MaxValue
                colvarObsMedida.AutoIncrement = False
                colvarObsMedida.IsNullable = True
                colvarObsMedida.IsPrimaryKey = False
                colvarObsMedida.IsForeignKey = False
                colvarObsMedida.IsReadOnly = False
                tblSchema.Columns.Add(colvarObsMedida)

                ' Stored only after all sixteen columns are added, so the Schema property returns
                ' this completed table on later calls.
                BaseSchema = tblSchema
                ' add this schema to the provider
                ' so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("M_RegistoDisciplinar", tblSchema)
            End If
        End Sub

#End Region

#Region "Query Accessor"
        ''' <summary>
        ''' Returns a new query over this table on each call. Reading Schema first guarantees the
        ''' column definitions exist, so this works before any record has been created.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            Return New Query(Schema)
        End Function
#End Region

#Region "Properties"
        ''' <summary>
        ''' Read as a plain Integer with no HasValue companion because the column is not nullable.
        ''' Assign it only to target an existing row, as Update does; for inserts the database fills
        ''' it.
        ''' </summary>
        <XmlAttribute("Pk_RegistoDisciplinar")> _
        Public Property Pk_RegistoDisciplinar As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_RegistoDisciplinar)
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Pk_RegistoDisciplinar, value)
            End Set
        End Property

        ''' <summary>
        ''' A database null reads as 0, so a stored 0 and a missing school look the same here; use
        ''' Fk_EscolaHasValue to tell them apart. Assigning any Integer, including 0, stores that
        ''' value and makes the column non-null.
        ''' </summary>
        <XmlAttribute("Fk_Escola")> _
        Public Property Fk_Escola As Integer
            Get
                Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
                If Not prop.HasValue Then
                    Return 0
                End If
                Return prop.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Escola, value)
            End Set
        End Property
        ''' <summary>
        ''' Setting False writes Nothing, clearing the column to null. Setting True writes 0 only
        ''' when the column is currently null, so an existing value such as 42 is kept rather than
        ''' reset. Marked XmlIgnore so only the value attribute is serialized.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_EscolaHasValue() As Boolean
            Get
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
                If Not value Then
                    SetColumnValue(Columns.Fk_Escola, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.Fk_Escola, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null-to-0 mapping as Fk_Escola: with FK_Aluno null, this returns 0 and
        ''' Fk_AlunoHasValue returns False.
        ''' </summary>
        <XmlAttribute("Fk_Aluno")> _
        Public Property Fk_Aluno As Integer
            Get
                Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
                If Not prop.HasValue Then
                    Return 0
                End If
                Return prop.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Aluno, value)
            End Set
        End Property
        ''' <summary>
        ''' Example: with FK_Aluno null, setting this True stores 0 and the getter then returns
        ''' True; setting it True again changes nothing.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_AlunoHasValue() As Boolean
            Get
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
                If Not value Then
                    SetColumnValue(Columns.Fk_Aluno, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.Fk_Aluno, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null FK_Turma reads as 0; assigning a value always stores it as non-null.
        ''' </summary>
        <XmlAttribute("Fk_Turma")> _
        Public Property Fk_Turma As Integer
            Get
                Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
                If Not prop.HasValue Then
                    Return 0
                End If
                Return prop.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Turma, value)
            End Set
        End Property
        ''' <summary>
        ''' False nulls FK_Turma; True fills in 0 only when the column is currently null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_TurmaHasValue() As Boolean
            Get
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
                If Not value Then
                    SetColumnValue(Columns.Fk_Turma, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.Fk_Turma, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null FK_Matricula reads as 0; check Fk_MatriculaHasValue before treating 0 as a real
        ''' key.
        ''' </summary>
        <XmlAttribute("Fk_Matricula")> _
        Public Property Fk_Matricula As Integer
            Get
                Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
                If Not prop.HasValue Then
                    Return 0
                End If
                Return prop.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Matricula, value)
            End Set
        End Property
        ''' <summary>
        ''' False nulls FK_Matricula; True leaves a present value untouched and only replaces a null
        ''' with 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_MatriculaHasValue() As Boolean
            Get
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
                If Not value Then
                    SetColumnValue(Columns.Fk_Matricula, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.Fk_Matricula, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null date reads as 1 January 1900 rather than DateTime.MinValue, so callers compare
        ''' against that sentinel or check DataOcorrenciaHasValue. Assigning a date, even
        ''' 1900-01-01, stores it as a real non-null value.
        ''' </summary>
        <XmlAttribute("DataOcorrencia")> _
        Public Property DataOcorrencia As DateTime
            Get
                Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataOcorrencia)
                If Not prop.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return prop.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.DataOcorrencia, value)
            End Set
        End Property
        ''' <summary>
        ''' Turning the flag on for a null date writes 1900-01-01, the same value the getter already
        ''' showed. The visible date stays the same, but the column stops being null and the getter
        ''' then returns True.
        ''' </summary>
        <XmlIgnore()> _
        Public Property DataOcorrenciaHasValue() As Boolean
            Get
                Dim obj As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataOcorrencia)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataOcorrencia)
                If Not value Then
                    SetColumnValue(Columns.DataOcorrencia, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.DataOcorrencia, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null FK_MotivoDisciplinar reads as 0; assigning a value always stores it as non-null.
        ''' </summary>
        <XmlAttribute("Fk_MotivoDisciplinar")> _
        Public Property Fk_MotivoDisciplinar As Integer
            Get
                Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoDisciplinar)
                If Not prop.HasValue Then
                    Return 0
                End If
                Return prop.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_MotivoDisciplinar, value)
            End Set
        End Property
        ''' <summary>
        ''' False nulls FK_MotivoDisciplinar; True replaces only a null with 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_MotivoDisciplinarHasValue() As Boolean
            Get
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoDisciplinar)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoDisciplinar)
                If Not value Then
                    SetColumnValue(Columns.Fk_MotivoDisciplinar, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.Fk_MotivoDisciplinar, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' String columns have no HasValue pair. The value, including Nothing, passes straight
        ''' through to the column.
        ''' </summary>
        <XmlAttribute("NumProcessoDisciplinar")> _
        Public Property NumProcessoDisciplinar As String
            Get
                Return GetColumnValue(Of String)(Columns.NumProcessoDisciplinar)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NumProcessoDisciplinar, value)
            End Set
        End Property

        ''' <summary>
        ''' A null FK_PenaDisciplinar reads as 0, the same as a stored 0; Fk_PenaDisciplinarHasValue
        ''' distinguishes the two.
        ''' </summary>
        <XmlAttribute("Fk_PenaDisciplinar")> _
        Public Property Fk_PenaDisciplinar As Integer
            Get
                Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PenaDisciplinar)
                If Not prop.HasValue Then
                    Return 0
                End If
                Return prop.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_PenaDisciplinar, value)
            End Set
        End Property
        ''' <summary>
        ''' False nulls FK_PenaDisciplinar; True writes 0 only if no value is present.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_PenaDisciplinarHasValue() As Boolean
            Get
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PenaDisciplinar)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PenaDisciplinar)
                If Not value Then
                    SetColumnValue(Columns.Fk_PenaDisciplinar, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.Fk_PenaDisciplinar, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null DataPena reads as 1 January 1900, the same sentinel as the other date columns.
        ''' </summary>
        <XmlAttribute("DataPena")> _
        Public Property DataPena As DateTime
            Get
                Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPena)
                If Not prop.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return prop.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.DataPena, value)
            End Set
        End Property
        ''' <summary>
        ''' For a null DataPena, setting True stores 1900-01-01; for a date already set, True leaves
        ''' it unchanged.
        ''' </summary>
        <XmlIgnore()> _
        Public Property DataPenaHasValue() As Boolean
            Get
                Dim obj As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPena)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPena)
                If Not value Then
                    SetColumnValue(Columns.DataPena, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.DataPena, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unbounded text, passed through unchanged in both directions.
        ''' </summary>
        <XmlAttribute("Observacoes")> _
        Public Property Observacoes As String
            Get
                Return GetColumnValue(Of String)(Columns.Observacoes)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Observacoes, value)
            End Set
        End Property

        ''' <summary>
        ''' A null CreatedOn reads as 1900-01-01. The Insert helper always assigns this property, so
        ''' a row created through it has CreatedOn non-null even when the argument is that sentinel.
        ''' </summary>
        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn As DateTime
            Get
                Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
                If Not prop.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return prop.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.CreatedOn, value)
            End Set
        End Property
        ''' <summary>
        ''' False nulls CreatedOn; True stores 1900-01-01 only when the column is null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property CreatedOnHasValue() As Boolean
            Get
                Dim obj As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
                If Not value Then
                    SetColumnValue(Columns.CreatedOn, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as given; the 50-character schema limit is not enforced in this class.
        ''' </summary>
        <XmlAttribute("CreatedBy")> _
        Public Property CreatedBy As String
            Get
                Return GetColumnValue(Of String)(Columns.CreatedBy)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.CreatedBy, value)
            End Set
        End Property

        ''' <summary>
        ''' A null ModifiedOn reads as 1900-01-01; assignment stores the date as a non-null value.
        ''' </summary>
        <XmlAttribute("ModifiedOn")> _
        Public Property ModifiedOn As DateTime
            Get
                Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
                If Not prop.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return prop.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.ModifiedOn, value)
            End Set
        End Property
        ''' <summary>
        ''' False nulls ModifiedOn; True fills 1900-01-01 only when the column is null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ModifiedOnHasValue() As Boolean
            Get
                Dim obj As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
                Return obj.HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim obj As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
                If Not value Then
                    SetColumnValue(Columns.ModifiedOn, Nothing)
                ElseIf value And Not obj.HasValue Then
                    SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, like CreatedBy.
        ''' </summary>
        <XmlAttribute("ModifiedBy")> _
        Public Property ModifiedBy As String
            Get
                Return GetColumnValue(Of String)(Columns.ModifiedBy)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.ModifiedBy, value)
            End Set
        End Property

        ''' <summary>
        ''' Unbounded text column, passed through unchanged in both directions.
        ''' </summary>
        <XmlAttribute("ObsMedida")> _
        Public Property ObsMedida As String
            Get
                Return GetColumnValue(Of String)(Columns.ObsMedida)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.ObsMedida, value)
            End Set
        End Property

#End Region


#Region "ForeignKey Properties"

#End Region

#Region "Helper Methods"
        ''' <summary>
        ''' Builds a record from every column value except the identity key and saves it as an
        ''' insert, since the parameterless constructor marked it new. The Integer and DateTime
        ''' setters always store a value, so passing 0 or 1900-01-01 writes those values rather than
        ''' null. A nullable column can stay null only if an instance's HasValue setter is used
        ''' instead of this helper.
        ''' </summary>
        Public Shared Sub Insert(ByVal varFk_Escola As Integer, ByVal varFk_Aluno As Integer, ByVal varFk_Turma As Integer, ByVal varFk_Matricula As Integer, ByVal varDataOcorrencia As DateTime, ByVal varFk_MotivoDisciplinar As Integer, ByVal varNumProcessoDisciplinar As String, ByVal varFk_PenaDisciplinar As Integer, ByVal varDataPena As DateTime, ByVal varObservacoes As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varObsMedida As String)
            Dim item As New RegistoDisciplinar()

            item.Fk_Escola = varFk_Escola

            item.Fk_Aluno = varFk_Aluno

            item.Fk_Turma = varFk_Turma

            item.Fk_Matricula = varFk_Matricula

            item.DataOcorrencia = varDataOcorrencia

            item.Fk_MotivoDisciplinar = varFk_MotivoDisciplinar

            item.NumProcessoDisciplinar = varNumProcessoDisciplinar

            item.Fk_PenaDisciplinar = varFk_PenaDisciplinar

            item.DataPena = varDataPena

            item.Observacoes = varObservacoes

            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            item.ObsMedida = varObsMedida

            ' Outside a web request HttpContext.Current is Nothing, so the name passed to Save
            ' comes from the thread's current principal. Inside a request, the request user's
            ' identity name is used.
            If (System.Web.HttpContext.Current Is Nothing) Then
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            Else
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            End If
        End Sub

        ''' <summary>
        ''' Overwrites an existing row without reading it first. A fresh instance receives the key
        ''' and all fifteen other column values, so each column is assigned from an argument, and
        ''' values such as 0, 1900-01-01 or Nothing are sent as given. CreatedOn and CreatedBy are
        ''' assigned too, so callers must pass the original values to keep them.
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_RegistoDisciplinar As Integer, ByVal varFk_Escola As Integer, ByVal varFk_Aluno As Integer, ByVal varFk_Turma As Integer, ByVal varFk_Matricula As Integer, ByVal varDataOcorrencia As DateTime, ByVal varFk_MotivoDisciplinar As Integer, ByVal varNumProcessoDisciplinar As String, ByVal varFk_PenaDisciplinar As Integer, ByVal varDataPena As DateTime, ByVal varObservacoes As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varObsMedida As String)
            Dim item As New RegistoDisciplinar()

            item.Pk_RegistoDisciplinar = varPk_RegistoDisciplinar

            item.Fk_Escola = varFk_Escola

            item.Fk_Aluno = varFk_Aluno

            item.Fk_Turma = varFk_Turma

            item.Fk_Matricula = varFk_Matricula

            item.DataOcorrencia = varDataOcorrencia

            item.Fk_MotivoDisciplinar = varFk_MotivoDisciplinar

            item.NumProcessoDisciplinar = varNumProcessoDisciplinar

            item.Fk_PenaDisciplinar = varFk_PenaDisciplinar

            item.DataPena = varDataPena

            item.Observacoes = varObservacoes

            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            item.ObsMedida = varObsMedida

            ' The constructor called MarkNew, so Save would attempt an insert. Clearing IsNew
            ' makes Save update the row identified by Pk_RegistoDisciplinar.
            item.IsNew = False
            ' The same identity choice as in Insert: the request user when HttpContext exists,
            ' otherwise the thread principal.
            If (System.Web.HttpContext.Current Is Nothing) Then
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            Else
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            End If
        End Sub

#End Region

#Region "Typed Columns"
        ''' <summary>
        ''' Index 0 refers to the first column added in GetTableSchema. Every accessor in this
        ''' region depends on that add order rather than looking up columns by name.
        ''' </summary>
        Public Shared ReadOnly Property Pk_RegistoDisciplinarColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(0)
            End Get
        End Property

        ''' <summary>
        ''' Index 1 is FK_Escola, the second column added.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(1)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(2)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(3)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(4)
            End Get
        End Property

        ''' <summary>
        ''' Index 5 is DataOcorrencia, the sixth Columns.Add call.
        ''' </summary>
        Public Shared ReadOnly Property DataOcorrenciaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(5)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_MotivoDisciplinarColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(6)
            End Get
        End Property

        Public Shared ReadOnly Property NumProcessoDisciplinarColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(7)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_PenaDisciplinarColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(8)
            End Get
        End Property

        Public Shared ReadOnly Property DataPenaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(9)
            End Get
        End Property

        ''' <summary>
        ''' Index 10 is Observacoes; the audit columns follow at 11 through 14.
        ''' </summary>
        Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(10)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(11)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(12)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(13)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(14)
            End Get
        End Property

        ''' <summary>
        ''' Index 15 is ObsMedida, the last column added. A column appended to the schema would take
        ''' index 16 and need its own accessor.
        ''' </summary>
        Public Shared ReadOnly Property ObsMedidaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(15)
            End Get
        End Property

#End Region

#Region "Columns Struct"
        ''' <summary>
        ''' Holds the database column names as Shared strings for GetColumnValue, SetColumnValue,
        ''' LoadByParam and queries. The values use the schema spelling (PK_ and FK_ in upper case),
        ''' while the field names use the property spelling. They are mutable Shared fields rather
        ''' than constants, so the properties read whatever value they hold at run time.
        ''' </summary>
        Public Structure Columns

            ''' <summary>
            ''' A Visual Basic Structure must declare at least one instance member variable, and
            ''' Shared fields don't count, so removing this field stops the type from compiling.
            ''' </summary>
            Dim x As Integer

            ''' <summary>
            ''' Represents Pk_RegistoDisciplinar
            ''' </summary>
            Public Shared Pk_RegistoDisciplinar As String = "PK_RegistoDisciplinar"

            ''' <summary>
            ''' Represents Fk_Escola
            ''' </summary>
            Public Shared Fk_Escola As String = "FK_Escola"

            ''' <summary>
            ''' Represents Fk_Aluno
            ''' </summary>
            Public Shared Fk_Aluno As String = "FK_Aluno"

            ''' <summary>
            ''' Represents Fk_Turma
            ''' </summary>
            Public Shared Fk_Turma As String = "FK_Turma"

            ''' <summary>
            ''' Represents Fk_Matricula
            ''' </summary>
            Public Shared Fk_Matricula As String = "FK_Matricula"

            ''' <summary>
            ''' Represents DataOcorrencia
            ''' </summary>
            Public Shared DataOcorrencia As String = "DataOcorrencia"

            ''' <summary>
            ''' Represents Fk_MotivoDisciplinar
            ''' </summary>
            Public Shared Fk_MotivoDisciplinar As String = "FK_MotivoDisciplinar"

            ''' <summary>
            ''' Represents NumProcessoDisciplinar
            ''' </summary>
            Public Shared NumProcessoDisciplinar As String = "NumProcessoDisciplinar"

            ''' <summary>
            ''' Represents Fk_PenaDisciplinar
            ''' </summary>
            Public Shared Fk_PenaDisciplinar As String = "FK_PenaDisciplinar"

            ''' <summary>
            ''' Represents DataPena
            ''' </summary>
            Public Shared DataPena As String = "DataPena"

            ''' <summary>
            ''' Represents Observacoes
            ''' </summary>
            Public Shared Observacoes As String = "Observacoes"

            ''' <summary>
            ''' Represents CreatedOn
            ''' </summary>
            Public Shared CreatedOn As String = "CreatedOn"

            ''' <summary>
            ''' Represents CreatedBy
            ''' </summary>
            Public Shared CreatedBy As String = "CreatedBy"

            ''' <summary>
            ''' Represents ModifiedOn
            ''' </summary>
            Public Shared ModifiedOn As String = "ModifiedOn"

            ''' <summary>
            ''' Represents ModifiedBy
            ''' </summary>
            Public Shared ModifiedBy As String = "ModifiedBy"

            ''' <summary>
            ''' Represents ObsMedida
            ''' </summary>
            Public Shared ObsMedida As String = "ObsMedida"

        End Structure

#End Region

    End Class
End Namespace
