' Maps the dbo.M_MatriculaAlunoPAPJuri table for the SubSonic data layer. It has a record class
' with typed properties over the table's eight columns and a collection class that can prune
' loaded rows in memory. The record class builds its table schema once, on first use, and
' registers it with the SubSonic provider; constructors, queries and the typed column accessors
' all read that shared schema. Getters and setters pass names from the nested Columns structure to
' the ActiveRecord value store. The shared Insert and Update helpers fill a fresh record and save
' it under the current user's name.
Imports SubSonic
Imports System.Web
Imports System.Xml.Serialization

Namespace DAL
    ''' <summary>
    ''' Strongly-typed collection for the MatriculaAlunoPAPJuriActum class.
    ''' </summary>
    <Serializable()> _
    Public Class MatriculaAlunoPAPJuriActumCollection
        Inherits ActiveList(Of MatriculaAlunoPAPJuriActum, MatriculaAlunoPAPJuriActumCollection)
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Prunes the already loaded list in place against the Where conditions held by the base
        ''' ActiveList, then returns the same instance so calls can be chained. Only Equals
        ''' conditions take effect: an item is removed when its property value differs from the
        ''' condition's parameter. For example, with a condition Nota = 10, rows with Nota 10 stay
        ''' and rows with Nota 12 are removed.
        ''' </summary>
        Public Function Filter() As MatriculaAlunoPAPJuriActumCollection
            ' Walks from the last index down to zero, so removing an item never shifts the items
            ' still waiting to be checked.
            For i As Integer = Me.Count - 1 To 0 Step -1
                Dim item As MatriculaAlunoPAPJuriActum = Me(i)
                ' Each condition is tested in turn; the first one an item fails removes it.
                For Each test As SubSonic.Where In Me.wheres
                    Dim p As System.Reflection.PropertyInfo
                    Dim val As Object
                    ' Starts False for each condition, so a condition that is not handled below
                    ' never removes the item.
                    Dim isMatch As Boolean = False
                    ' The Where column name is used as a public property name of
                    ' MatriculaAlunoPAPJuriActum, ignoring case, so database column names match too.
                    p = item.GetType().GetProperty(test.ColumnName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                    If p.CanRead Then
                        val = p.GetValue(item, Nothing)

                        ' Comparison kinds other than Equals fall through and keep the item.
                        Select Case test.Comparison
                            Case Comparison.Equals
                                ' Object.Equals treats two Nothing values as equal, so a null
                                ' column kept against a Nothing parameter survives. A boxed
                                ' Integer never equals a boxed Long, so the parameter's type must
                                ' match the property's type.
                                If (Not Object.Equals(val, test.ParameterValue)) Then
                                    isMatch = True
                                End If
                        End Select
                    End If
                    If isMatch Then
                        ' Exit For leaves the conditions loop at once, so an item already removed
                        ' is not removed a second time by a later condition.
                        Me.Remove(item)
                        Exit For
                    End If
                Next
            Next
            Return Me
        End Function

    End Class

    ''' <summary>
    ''' This is an ActiveRecord class which wraps the M_MatriculaAlunoPAPJuri table.
    ''' </summary>
    <Serializable()> _
    Public Class MatriculaAlunoPAPJuri
        Inherits ActiveRecord(Of MatriculaAlunoPAPJuri)
#Region " .ctors and Default Settings "

        ''' <summary>
        ''' Creates a new, unsaved record. The schema is ensured first, so the defaults step can see
        ''' the column definitions; MarkNew then makes Save issue an insert.
        ''' </summary>
        Public Sub New()
            SetSQLProps()
            InitSetDefaults()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Same as the parameterless constructor, except that column defaults come from
        ''' ForceDefaults only when asked. With False, no default step runs at all.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            SetSQLProps()
            If useDatabaseDefaults Then
                ForceDefaults()
            End If
            MarkNew()
        End Sub

        ''' <summary>
        ''' Applies the base class defaults; the loading constructors call it before the load, so
        ''' loaded values overwrite the defaults.
        ''' </summary>
        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub

        ''' <summary>
        ''' Loads the row whose primary key equals keyID. The defaults set beforehand remain only
        ''' where the load supplies nothing.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by matching a single column, named by a Columns entry, against columnValue.
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Shared entry point that every constructor and the Schema property go through, so the
        ''' table definition exists before any column access.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            GetTableSchema()
        End Sub
#End Region

#Region " Schema and Query Accessor  "
        ''' <summary>
        ''' Builds the schema lazily on first read. Callers such as CreateQuery and the typed column
        ''' accessors can therefore use it before any record has been constructed.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                If BaseSchema Is Nothing Then
                    SetSQLProps()
                End If
                Return BaseSchema
            End Get
        End Property

        ''' <summary>
        ''' Runs its body only until IsSchemaInitialized reports True, so repeated constructor calls
        ''' reuse one schema. Columns are added in a fixed order, and the typed column accessors
        ''' below depend on that order by index.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim schema As TableSchema.Table = New TableSchema.Table("M_MatriculaAlunoPAPJuri", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                schema.Columns = New TableSchema.TableColumnCollection()
                schema.SchemaName = "dbo"
                'columns
                Dim colvarPk_MatriculaAlunoPAPJuri As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarPk_MatriculaAlunoPAPJuri.ColumnName = "PK_MatriculaAlunoPAPJuri"
                colvarPk_MatriculaAlunoPAPJuri.DataType = DbType.Int32
                colvarPk_MatriculaAlunoPAPJuri.MaxLength = 0
                ' The key is AutoIncrement, so the database assigns it on insert and Insert does
                ' not take a key value.
                colvarPk_MatriculaAlunoPAPJuri.AutoIncrement = True
                colvarPk_MatriculaAlunoPAPJuri.IsNullable = False
                colvarPk_MatriculaAlunoPAPJuri.IsPrimaryKey = True
                colvarPk_MatriculaAlunoPAPJuri.IsForeignKey = False
                colvarPk_MatriculaAlunoPAPJuri.IsReadOnly = False
                schema.Columns.Add(colvarPk_MatriculaAlunoPAPJuri)
                Dim colvarFk_MatriculaAlunoPAP As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarFk_MatriculaAlunoPAP.ColumnName = "FK_MatriculaAlunoPAP"
                colvarFk_MatriculaAlunoPAP.DataType = DbType.Int32
                colvarFk_MatriculaAlunoPAP.MaxLength = 0
                colvarFk_MatriculaAlunoPAP.AutoIncrement = False
                colvarFk_MatriculaAlunoPAP.IsNullable = True
                colvarFk_MatriculaAlunoPAP.IsPrimaryKey = False
                colvarFk_MatriculaAlunoPAP.IsForeignKey = False
                colvarFk_MatriculaAlunoPAP.IsReadOnly = False
                schema.Columns.Add(colvarFk_MatriculaAlunoPAP)
                Dim colvarNomeJuri As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarNomeJuri.ColumnName = "NomeJuri"
                colvarNomeJuri.DataType = DbType.AnsiString
                ' String columns carry their database lengths: 255 for NomeJuri and 50 for the
                ' CreatedBy and ModifiedBy audit columns.
                colvarNomeJuri.MaxLength = 255
                colvarNomeJuri.AutoIncrement = False
                colvarNomeJuri.IsNullable = True
                colvarNomeJuri.IsPrimaryKey = False
                colvarNomeJuri.IsForeignKey = False
                colvarNomeJuri.IsReadOnly = False
                schema.Columns.Add(colvarNomeJuri)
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
                Dim colvarNota As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarNota.ColumnName = "Nota"
                colvarNota.DataType = DbType.Double
                colvarNota.MaxLength = 0
                colvarNota.AutoIncrement = False
                colvarNota.IsNullable = True
                colvarNota.IsPrimaryKey = False
                colvarNota.IsForeignKey = False
                colvarNota.IsReadOnly = False
                schema.Columns.Add(colvarNota)
                ' BaseSchema is assigned before the provider registration, so Schema returns this
                ' table even if that registration fails.
                BaseSchema = schema
                'add this schema to the provider
                'so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("M_MatriculaAlunoPAPJuri", schema)
            End If
        End Sub

        ''' <summary>
        ''' Returns a query over this table, built on the lazily created schema.
        ''' </summary>
        Public Shared Function CreateQuery() As SubSonic.Query
            Return New SubSonic.Query(Schema)
        End Function
#End Region

#Region " Props "


        <XmlAttribute("Pk_MatriculaAlunoPAPJuri")> _
        Public Property Pk_MatriculaAlunoPAPJuri() As Integer
            Get
                ' The key column is not nullable, so it is read directly as Integer without a null
                ' check.
                Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoPAPJuri)
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Pk_MatriculaAlunoPAPJuri, value)
            End Set
        End Property

        <XmlAttribute("Fk_MatriculaAlunoPAP")> _
        Public Property Fk_MatriculaAlunoPAP() As Integer
            Get
                ' A database null reads back as 0, so 0 cannot be told apart from null here; use
                ' Fk_MatriculaAlunoPAPHasValue for that.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_MatriculaAlunoPAP)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_MatriculaAlunoPAP, value)
            End Set
        End Property

        ''' <summary>
        ''' Exposes whether the nullable FK column holds a value. It carries XmlIgnore so it does
        ''' not appear as an attribute beside the value itself.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_MatriculaAlunoPAPHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Fk_MatriculaAlunoPAP) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Setting False clears the column to null. Setting True only writes 0 when the
                ' column is currently null, so an existing value is kept: null becomes 0, but 15
                ' stays 15.
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_MatriculaAlunoPAP)
                If Not value Then
                    SetColumnValue(Columns.Fk_MatriculaAlunoPAP, Nothing)
                ElseIf value = True And current Is Nothing Then
                    SetColumnValue(Columns.Fk_MatriculaAlunoPAP, 0)
                End If
            End Set
        End Property


        <XmlAttribute("NomeJuri")> _
        Public Property NomeJuri() As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeJuri)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NomeJuri, value)
            End Set
        End Property

        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                ' A null CreatedOn reads back as a fixed default DateTime built here, and
                ' CreatedOnHasValue = True writes the same value, so both paths agree.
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

        ''' <summary>
        ''' Same pattern as Fk_MatriculaAlunoPAPHasValue: False stores null, and True fills in the
        ''' fixed default date only when the column is null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property CreatedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.CreatedOn) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
                If Not value Then
                    SetColumnValue(Columns.CreatedOn, Nothing)
                ElseIf value = True And current Is Nothing Then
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
                ' Like CreatedOn, a null ModifiedOn reads back as the same fixed default DateTime,
                ' so callers must check ModifiedOnHasValue to spot a real null.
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

        ''' <summary>
        ''' Setting False clears ModifiedOn; setting True fills in the fixed default date only when
        ''' the column is currently null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ModifiedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.ModifiedOn) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
                If Not value Then
                    SetColumnValue(Columns.ModifiedOn, Nothing)
                ElseIf value = True And current Is Nothing Then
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

        <XmlAttribute("Nota")> _
        Public Property Nota() As Double
            Get
                ' A null grade reads back as 0, which looks the same as a real grade of 0;
                ' NotaHasValue tells them apart.
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Nota)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Nota, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NotaHasValue() As Boolean
            Get
                If GetColumnValue(Of Double?)(Columns.Nota) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                ' For example, with Nota null, setting True stores 0; with Nota 7.5, setting True
                ' leaves 7.5 untouched; setting False always stores null.
                Dim current As Double? = GetColumnValue(Of Double?)(Columns.Nota)
                If Not value Then
                    SetColumnValue(Columns.Nota, Nothing)
                ElseIf value = True And current Is Nothing Then
                    SetColumnValue(Columns.Nota, 0)
                End If
            End Set
        End Property


#End Region

#Region " Inserts and Updates "
        '''<summary>
        ''' Inserts a record, can be used with the Object Data Source
        '''</summary>
        Public Overloads Shared Sub Insert(ByVal varFk_MatriculaAlunoPAP As Integer, ByVal varNomeJuri As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varNota As Double)
            ' The parameterless constructor marks the record new, so Save inserts a row and the
            ' database assigns the auto-increment key.
            Dim item As MatriculaAlunoPAPJuri = New MatriculaAlunoPAPJuri()

            ' The nullable columns are always assigned from non-nullable parameters, so this
            ' helper never stores null in them.
            item.Fk_MatriculaAlunoPAP = varFk_MatriculaAlunoPAP

            item.NomeJuri = varNomeJuri

            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            item.Nota = varNota

            ' HttpContext.Current is Nothing outside an ASP.NET request, so the thread's principal
            ' supplies the user name instead.
            If HttpContext.Current IsNot Nothing Then
                item.Save(HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        '''<summary>
        ''' Updates a record, can be used with the Object Data Source
        '''</summary>
        Public Overloads Shared Sub Update(ByVal varPk_MatriculaAlunoPAPJuri As Integer, ByVal varFk_MatriculaAlunoPAP As Integer, ByVal varNomeJuri As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varNota As Double)
            ' Builds a detached record without reading the row first, so every column is
            ' overwritten with the passed values.
            Dim item As MatriculaAlunoPAPJuri = New MatriculaAlunoPAPJuri()

            item.Pk_MatriculaAlunoPAPJuri = varPk_MatriculaAlunoPAPJuri

            item.Fk_MatriculaAlunoPAP = varFk_MatriculaAlunoPAP

            item.NomeJuri = varNomeJuri

            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            item.Nota = varNota

            ' Clearing IsNew after the constructor's MarkNew makes Save issue an update keyed on
            ' varPk_MatriculaAlunoPAPJuri instead of an insert.
            item.IsNew = False

            ' Same user-name choice as in Insert: the web request's user when one exists,
            ' otherwise the thread's principal.
            If HttpContext.Current IsNot Nothing Then
                item.Save(HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub
#End Region

#Region " Typed Columns "
        ''' <summary>
        ''' Each typed accessor reads a column by position, 0 through 7, in the order GetTableSchema
        ''' adds them. Reordering the Add calls would silently return the wrong column.
        ''' </summary>
        Public Shared ReadOnly Property Pk_MatriculaAlunoPAPJuriColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(0)
            End Get
        End Property
        Public Shared ReadOnly Property Fk_MatriculaAlunoPAPColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(1)
            End Get
        End Property
        Public Shared ReadOnly Property NomeJuriColumn() As TableSchema.TableColumn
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
        Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(7)
            End Get
        End Property
#End Region

#Region " Columns Struct "
        ''' <summary>
        ''' Holds the database column names used as keys by the property getters and setters, by
        ''' LoadByParam and by the Where column names that Filter resolves to properties. The fields
        ''' are Shared and not read-only, so assigning to one changes it for every record.
        ''' </summary>
        Public Structure Columns
            ''' <summary>
            ''' A Visual Basic Structure must declare at least one instance field, and this field
            ''' exists only to satisfy that rule.
            ''' </summary>
            Dim x As Integer
            Public Shared Pk_MatriculaAlunoPAPJuri As String = "PK_MatriculaAlunoPAPJuri"
            Public Shared Fk_MatriculaAlunoPAP As String = "FK_MatriculaAlunoPAP"
            Public Shared NomeJuri As String = "NomeJuri"
            Public Shared CreatedOn As String = "CreatedOn"
            Public Shared CreatedBy As String = "CreatedBy"
            Public Shared ModifiedOn As String = "ModifiedOn"
            Public Shared ModifiedBy As String = "ModifiedBy"
            Public Shared Nota As String = "Nota"
        End Structure
#End Region

    End Class
End Namespace
