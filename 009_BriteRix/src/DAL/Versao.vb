' Maps rows of the dbo.D_Versao table to objects through SubSonic's ActiveRecord base. Every
' constructor first calls SetSQLProps. That call builds the table schema once per type, stores it
' in BaseSchema and registers it with the "SubSonicProvider" provider so queries can find it by
' name. The typed properties read and write column values through the name constants in Columns,
' while the shared *Column properties pick schema columns by position. Nullable integer and date
' columns return substitute values when empty and have HasValue companions to set or clear the
' null. The shared Insert and Update build a fresh item and save it under the current user's name.
Option Strict Off
Option Explicit On

Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace DAL
    '''<summary>
    ''' This is an ActiveRecord class which wraps the d_Versao table.
    '''</summary>
    <Serializable()> _
    Public Class Versao
        Inherits ActiveRecord(Of Versao)
        #Region ".ctors and Default Settings"

        ''' <summary>
        ''' Builds a new unsaved record. The schema must exist before SetDefaults runs, and MarkNew
        ''' makes a later Save insert rather than update.
        ''' </summary>
        Public Sub New()
            SetSQLProps()
            InitSetDefaults()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Lets the caller apply database defaults through ForceDefaults. When the flag is False,
        ''' neither SetDefaults nor ForceDefaults runs, so columns keep whatever values the base
        ''' class starts with.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            SetSQLProps()
            If useDatabaseDefaults
                ForceDefaults()
            End If
            MarkNew()
        End Sub

        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub

        ''' <summary>
        ''' Loads the existing row whose primary key equals keyID. Unlike the parameterless
        ''' constructors, it does not call MarkNew.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads the row where columnName equals columnValue, so columnName must be a database
        ''' column name such as those held in Columns.
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Runs on every construction. The real work is guarded inside GetTableSchema, so repeated
        ''' calls only repeat a flag check.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            GetTableSchema()
        End Sub

        #End Region

        #Region "Schema Access"

        ''' <summary>
        ''' Builds the schema on first use if no instance has been created yet. Shared callers such
        ''' as CreateQuery and the *Column properties therefore work without constructing a Versao.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                If BaseSchema Is Nothing Then
                    SetSQLProps()
                End If
                Return BaseSchema
            End Get
        End Property

        Private Shared Sub GetTableSchema()
            ' The IsSchemaInitialized check keeps the schema from being rebuilt and registered
            ' again each time a Versao is constructed.
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim schema As TableSchema.Table = New TableSchema.Table("D_Versao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                schema.Columns = New TableSchema.TableColumnCollection()
                schema.SchemaName = "dbo"
                'columns

                Dim colvarPk_Versao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarPk_Versao.ColumnName = "PK_Versao"
                colvarPk_Versao.DataType = DbType.Int32
                colvarPk_Versao.MaxLength = 0
                ' The column is marked auto-increment, so the database supplies the key on insert
                ' and the shared Insert never passes one.
                colvarPk_Versao.AutoIncrement = True
                colvarPk_Versao.IsNullable = False
                colvarPk_Versao.IsPrimaryKey = True
                colvarPk_Versao.IsForeignKey = False
                colvarPk_Versao.IsReadOnly = False
                schema.Columns.Add(colvarPk_Versao)

                Dim colvarFk_Escola As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarFk_Escola.ColumnName = "FK_Escola"
                colvarFk_Escola.DataType = DbType.Int32
                colvarFk_Escola.MaxLength = 0
                colvarFk_Escola.AutoIncrement = False
                colvarFk_Escola.IsNullable = True
                colvarFk_Escola.IsPrimaryKey = False
                ' FK_Escola is declared nullable and is not flagged as a foreign key, so the
                ' schema itself records no relation for it.
                colvarFk_Escola.IsForeignKey = False
                colvarFk_Escola.IsReadOnly = False
                schema.Columns.Add(colvarFk_Escola)

                Dim colvarVersao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                ' The database column is named "Versao", but the property and the Columns field
                ' that reach it are named VersaoX.
                colvarVersao.ColumnName = "Versao"
                colvarVersao.DataType = DbType.AnsiString
                ' The three ANSI string columns (Versao, CreatedBy, ModifiedBy) are all declared
                ' with a maximum length of 50.
                colvarVersao.MaxLength = 50
                colvarVersao.AutoIncrement = False
                colvarVersao.IsNullable = True
                colvarVersao.IsPrimaryKey = False
                colvarVersao.IsForeignKey = False
                colvarVersao.IsReadOnly = False
                schema.Columns.Add(colvarVersao)

                Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarCreatedOn.ColumnName = "CreatedOn"
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                schema.Columns.Add(colvarCreatedOn)

                Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarCreatedBy.ColumnName = "CreatedBy"
                colvarCreatedBy.DataType = DbType.AnsiString
                colvarCreatedBy.MaxLength = 50
                colvarCreatedBy.AutoIncrement = False
                colvarCreatedBy.IsNullable = True
                colvarCreatedBy.IsPrimaryKey = False
                colvarCreatedBy.IsForeignKey = False
                colvarCreatedBy.IsReadOnly = False
                schema.Columns.Add(colvarCreatedBy)

                Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarModifiedOn.ColumnName = "ModifiedOn"
                colvarModifiedOn.DataType = DbType.DateTime
                colvarModifiedOn.MaxLength = 0
                colvarModifiedOn.AutoIncrement = False
                colvarModifiedOn.IsNullable = True
                colvarModifiedOn.IsPrimaryKey = False
                colvarModifiedOn.IsForeignKey = False
                colvarModifiedOn.IsReadOnly = False
                schema.Columns.Add(colvarModifiedOn)

                Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 50
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                schema.Columns.Add(colvarModifiedBy)

                ' Later calls to Schema read back this assignment; registering with the provider
                ' afterwards makes the table reachable by the name "D_Versao".
                BaseSchema = schema
                ' add this schema to the provider
                ' so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("D_Versao", schema)
            End If
        End Sub

        Public Shared Function CreateQuery() As Query
            ' Going through Schema guarantees the schema is built before the query is created.
            Return New Query(Schema)
        End Function

        #End Region

        #Region "Props"
          
        <XmlAttribute("Pk_Versao")> _
        Public Property Pk_Versao() As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Versao)
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Pk_Versao, value)
            End Set
        End Property
          
        <XmlAttribute("Fk_Escola")> _
        Public Property Fk_Escola() As Integer
            Get
                ' A null FK_Escola reads as 0, so through this property 0 cannot be told apart
                ' from null; use Fk_EscolaHasValue to distinguish them.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Escola)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Always stores a non-null integer; to clear the column, set Fk_EscolaHasValue to
                ' False instead.
                SetColumnValue(Columns.Fk_Escola, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Fk_EscolaHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_Escola).HasValue
            End Get
            Set(ByVal value As Boolean)
                ' False writes null. True writes 0 only when the column is currently null, so a
                ' null becomes 0 while an existing 7 stays 7.
                Dim source As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Escola)

                If Not value Then
                    SetColumnValue(Columns.Fk_Escola, Nothing)
                ElseIf value And Not source.HasValue Then
                    SetColumnValue(Columns.Fk_Escola, 0)
                End If
            End Set
        End Property

        <XmlAttribute("VersaoX")> _
        Public Property VersaoX() As String
            Get
                Return GetColumnValue(Of String)(Columns.VersaoX)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.VersaoX, value)
            End Set
        End Property
          
        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                ' A null CreatedOn reads as 1 January 1900, the same value CreatedOnHasValue
                ' writes when it fills a null.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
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
                ' Same rule as Fk_EscolaHasValue: False clears the date, while True fills only a
                ' null with 1 January 1900 and leaves an existing date untouched.
                Dim source As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)

                If Not value Then
                    SetColumnValue(Columns.CreatedOn, Nothing)
                ElseIf value And Not source.HasValue Then
                    SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        <XmlAttribute("CreatedBy")> _
        Public Property CreatedBy() As String
            Get
                Return GetColumnValue(Of String)(Columns.CreatedBy)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.CreatedBy, value)
            End Set
        End Property
          
        <XmlAttribute("ModifiedOn")> _
        Public Property ModifiedOn() As DateTime
            Get
                ' A null ModifiedOn reads as 1 January 1900, matching CreatedOn.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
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
                ' False clears ModifiedOn; True fills only a null with 1 January 1900.
                Dim source As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)

                If Not value Then
                    SetColumnValue(Columns.ModifiedOn, Nothing)
                ElseIf value And Not source.HasValue Then
                    SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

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


        #Region "Inserts and Updates"

        ''' <summary>
        ''' Inserts a record, can be used with the Object Data Source
        ''' </summary>
        Public Shared Sub Insert(ByVal varFk_Escola As Integer, ByVal varVersaoX As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
            ' The parameterless constructor marks the item new, so Save inserts it. No key is set,
            ' because PK_Versao is auto-increment.
            Dim item As New Versao()

            item.Fk_Escola = varFk_Escola
            
            item.VersaoX = varVersaoX
            
            item.CreatedOn = varCreatedOn
            
            item.CreatedBy = varCreatedBy
            
            item.ModifiedOn = varModifiedOn
            
            item.ModifiedBy = varModifiedBy
            
        ' Under ASP.NET the user name passed to Save comes from the request's user; otherwise it
        ' comes from the thread's current principal.
        If System.Web.HttpContext.Current IsNot Nothing Then
            item.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
        End Sub

        ''' <summary>
        ''' Updates a record, can be used with the Object Data Source
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_Versao As Integer, ByVal varFk_Escola As Integer, ByVal varVersaoX As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
            ' The item is filled from the parameters without reading the row first. Every column
            ' is therefore overwritten, including CreatedOn and CreatedBy.
            Dim item As New Versao()

            item.Pk_Versao = varPk_Versao
            
            item.Fk_Escola = varFk_Escola
            
            item.VersaoX = varVersaoX
            
            item.CreatedOn = varCreatedOn
            
            item.CreatedBy = varCreatedBy
            
            item.ModifiedOn = varModifiedOn
            
            item.ModifiedBy = varModifiedBy
            
            ' Clearing IsNew makes Save treat the item as the existing row identified by Pk_Versao
            ' instead of inserting a new one.
            item.IsNew = False
            
        If System.Web.HttpContext.Current IsNot Nothing Then
            item.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
        End Sub

        #End Region

        #Region "Shared Columns struct"
        Public Shared ReadOnly Property Pk_VersaoColumn() As TableSchema.TableColumn
            Get
                ' Each index matches the order of the Add calls in GetTableSchema: 0 is PK_Versao,
                ' 1 FK_Escola, 2 Versao, 3 CreatedOn, 4 CreatedBy, 5 ModifiedOn, 6 ModifiedBy.
                Return Schema.Columns(0)
            End Get
        End Property
        Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(1)
            End Get
        End Property
        Public Shared ReadOnly Property VersaoXColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(2)
            End Get
        End Property
        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(3)
            End Get
        End Property
        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(4)
            End Get
        End Property
        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(5)
            End Get
        End Property
        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(6)
            End Get
        End Property

        #End Region

        #Region "Columns Struct"
        Public Structure Columns
            
            ''' <summary>
            ''' These are the database column names used by every property accessor. They are
            ''' writable Shared fields rather than constants, so assigning one at run time would
            ''' redirect every accessor that uses it.
            ''' </summary>
            Public Shared Pk_Versao As String = "PK_Versao"
            Public Shared Fk_Escola As String = "FK_Escola"
            Public Shared VersaoX As String = "Versao"
            Public Shared CreatedOn As String = "CreatedOn"
            Public Shared CreatedBy As String = "CreatedBy"
            Public Shared ModifiedOn As String = "ModifiedOn"
            Public Shared ModifiedBy As String = "ModifiedBy"
            
            ''' <summary>
            ''' A Visual Basic Structure must declare at least one instance member; this field fills
            ''' that requirement and carries no data.
            ''' </summary>
            Dim x As Integer

        End Structure

        #End Region

    End Class
End Namespace
