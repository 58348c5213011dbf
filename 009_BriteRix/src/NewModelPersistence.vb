' Stores objects as JSON text under a string key in the _NewModelPersistence table of the
' Identificacao database item. The public methods and Save call CreateDataStore first, which sets
' the connection string if empty and, until it completes once, creates the table. It also copies
' rows from the older _ModelPressistence table when the new one is empty. SerializeModel writes
' through Save, which checks Exists and then runs Update or Insert. DeSerializeModel checks
' existence or freshness before Load and otherwise returns Nothing. Keys and values are put into
' the query text after EscapeToSql.
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions

Public Class NewModelPersistence

    ''' <summary>
    ''' Shared flag set only after setup finishes, so a failing statement leaves it False and setup
    ''' runs again on the next call.
    ''' </summary>
    Private Shared DataStoreCreated As Boolean = False
    Private Const OldDataStoreName = "_ModelPressistence"
    Private Const DataStoreName = "_NewModelPersistence"
    Private Const PkField = "Pk_NewModelPersistence"

    Private Const updateQuery = "update {0} set Model = '{1}', ModifiedOn = getdate() where {2} = '{3}'"
    ''' <summary>
    ''' There is no column list, so values follow the creation order: key, Model, CreatedOn,
    ''' ModifiedOn.
    ''' </summary>
    Private Const insertQuery = "insert into {0} values('{1}', '{2}', getdate(), getdate())"
    Private Const existsQuery = "select 1 from {0} where {1} = '{2}'"
    ''' <summary>
    ''' Despite its name it matches rows modified after {3}, the fresh ones.
    ''' </summary>
    Private Const tooOldQuery = "select 1 from {0} where {1} = '{2}' and ModifiedOn > '{3}'"
    Private Const loadQuery = "select Model from {0} where {1} = '{2}'"

    Private Shared Sub CreateDataStore()
        ' Runs before the flag check, so the connection string is checked on every call.
        If (SQL.GetConnectionString(BdItem.Identificacao) = "") Then SQL.SetConnectionString(BdItem.Identificacao, SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString)
        If DataStoreCreated Then Exit Sub

        'Create a datastore for the view instances, if it doesn't exists
        'ReSharper disable once SpecifyACultureInStringConversionExplicitly
        SQL.X(BdItem.Identificacao, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (Pk_NewModelPersistence varchar(100) primary key, Model text, CreatedOn datetime, ModifiedOn datetime)".FormatWith(NewModelPersistence.DataStoreName))
        ' Old rows are copied only while the new table is empty; keys are kept and both dates
        ' reset to now.
        Dim HasAnyData = MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(SQL.Q(BdItem.Identificacao, "select count(*) from _NewModelPersistence"), 0) > 0
        If Not HasAnyData Then
            'Replicate all data from older model persistence schema
            'ReSharper disable once SpecifyACultureInStringConversionExplicitly
            SQL.X(BdItem.Identificacao, "if exists (select table_name from information_schema.tables where table_name = '{0}')insert into {1} (Pk_NewModelPersistence, Model, CreatedOn, ModifiedOn) select Pk_ModelPressistence, Model, getdate(), getdate() from {0}".FormatWith(NewModelPersistence.OldDataStoreName, NewModelPersistence.DataStoreName))
        End If
        
        DataStoreCreated = true
    End Sub

    ''' <summary>
    ''' Overwrites any existing value for the key; an update refreshes ModifiedOn and leaves
    ''' CreatedOn.
    ''' </summary>
    Public Shared Sub SerializeModel(Of T)(ByVal m As T, key As String)
        CreateDataStore()

        Dim serialized = ServiceStack.StringExtensions.ToJson(m)
        Save(key, serialized)
    End Sub

    ''' <summary>
    ''' Returns Nothing for an absent key, which is the default value when T is a value type.
    ''' </summary>
    Public Shared Function DeSerializeModel(Of T)(ByVal key As String) As T
        CreateDataStore()

        'Search
        If Not Exists(key) Then Return Nothing

        'Deserialize and return
        Dim Serialized = Load(key)
        Return ServiceStack.StringExtensions.FromJson(Of T)(Serialized)
    End Function

    ''' <summary>
    ''' The comparison is strict: with fresherThan 10:00, a row modified at 10:01 is returned, while
    ''' one at 10:00 or 09:59 gives Nothing.
    ''' </summary>
    Public Shared Function DeSerializeModel(Of T)(ByVal key As String, ByVal fresherThan As DateTime) As T
        CreateDataStore()

        'Search
        If Not IsFresherThan(key, fresherThan) Then Return Nothing

        'Deserialize and return
        Dim Serialized = Load(key)
        Return ServiceStack.StringExtensions.FromJson(Of T)(Serialized)
    End Function

    ''' <summary>
    ''' The existence check and the write are separate statements.
    ''' </summary>
    Private Shared Sub Save(ByVal key As String, ByVal value As String)
        CreateDataStore()

        If (Exists(key)) Then
            Update(key, value)
        Else
            Insert(key, value)
        End If
    End Sub

    Private Shared Sub Update(ByVal key As String, ByVal value As String)
        'Query
        'ReSharper disable once SpecifyACultureInStringConversionExplicitly
        SQL.X(BdItem.Identificacao, NewModelPersistence.updateQuery.FormatWith(NewModelPersistence.DataStoreName, value.EscapeToSql, NewModelPersistence.PkField, key.EscapeToSql))
    End Sub

    Private Shared Sub Insert(ByVal key As String, ByVal value As String)
        'ReSharper disable once SpecifyACultureInStringConversionExplicitly
        SQL.X(BdItem.Identificacao, NewModelPersistence.insertQuery.FormatWith(NewModelPersistence.DataStoreName, key.EscapeToSql, value.EscapeToSql))
    End Sub

    ''' <summary>
    ''' A missing row leaves FirstCell at its default 0, so the result is False.
    ''' </summary>
    Private Shared Function Exists(ByVal key As String) As Boolean
        'Query
        'ReSharper disable once SpecifyACultureInStringConversionExplicitly
        Return MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(SQL.Q(BdItem.Identificacao, NewModelPersistence.existsQuery.FormatWith(NewModelPersistence.DataStoreName, NewModelPersistence.PkField, key.EscapeToSql)), 0) > 0
    End Function

    ''' <summary>
    ''' validity goes into the query as quoted text with its date and time of day.
    ''' </summary>
    Private Shared Function IsFresherThan(ByVal key As String, ByVal validity As Date) As Boolean
        'Query
        'ReSharper disable once SpecifyACultureInStringConversionExplicitly
        Return MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(SQL.Q(BdItem.Identificacao, NewModelPersistence.tooOldQuery.FormatWith(NewModelPersistence.DataStoreName, NewModelPersistence.PkField, key.EscapeToSql, validity.ToString("yyyyMMdd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture))), 0) > 0
    End Function

    ''' <summary>
    ''' A missing row yields "" through the FirstCell default.
    ''' </summary>
    Private Shared Function Load(ByVal key As String) As String
        'Query
        'ReSharper disable once SpecifyACultureInStringConversionExplicitly
        Return MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of String)(SQL.Q(BdItem.Identificacao, NewModelPersistence.loadQuery.FormatWith(NewModelPersistence.DataStoreName, NewModelPersistence.PkField, key.EscapeToSql)), "")
    End Function
End Class
