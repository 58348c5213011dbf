' Stores models of any type as JSON rows in one SQL Server table and reads them back, keyed either
' by the primary-key Id or by a non-unique KeySuplement value, with TypeName and ModifiedOn used
' as filters. Every public method except CanUse and Delete first calls CreateDataStore, which
' fills in an empty connection string and creates the table once per process, guarded by the
' shared DataStoreCreated flag. Writers serialize with ServiceStack's JsonSerializer(Of T) and run
' statements through SQL.X. Readers run SQL.Q, turn the Id and JSON columns into a dictionary and
' deserialize each value as T.
Imports System.Collections.Generic
Imports System.Globalization
Imports ServiceStack.Text
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Public Class ModelPersister
  Private Const DataStoreName As String = "ModelPersister"
  Private Const PkField As String = "Id"
  Private Const TypeField As String = "TypeName"
  Private Const ModelField As String = "SerielizedModel"
  Private Const KeySuplement As String = "KeySuplement"
  Private Const CreatedOn As String = "CreatedOn"
  Private Const CreatedBy As String = "CreatedBy"
  Private Const ModifiedOn As String = "ModifiedOn"
  Private Const ModifiedBy As String = "ModifiedBy"
  ''' <summary>
  ''' In the templates the methods use, the {n} placeholders receive the table and column constants
  ''' above, and data values travel as @ parameters.
  ''' </summary>
  Private Const updateQueryByID As String = "update {0} set {1} = @json ,{2} = @Name, {3} = getdate() where {4} = @id"
  Private Const insertQuery As String = "insert into {0}({1},{2},{3},{4},{5},{6}) values(@id, @json, @name, @key, getdate(), getdate())"
  Private Const insertWithKeySuplementQuery As String = "insert into {0}({1},{2},{3},{4},{5},{6}) values('{7}', '{8}', '{9}', '{10}', getdate(), getdate())"
  Private Const udatetWithKeySuplementQuery As String = "update {0} set {1} = @json , {2} = @name , {3} = getdate() where {4} = @key"
  Private Const selectWithKeySuplementQuery As String = " select {0} from {1} where {2} = @key "
  Private Const tooOldQuery As String = "select 1 from {0} where {1} = @key and ModifiedOn > @validity"
  Private Const loadValueQuery As String = "select {0} from {1} where {2} = @p1"
  Private Const loadQuery As String = "select {0}, {1} from {2} where {3} = @p1"
  Private Const loadFresherQuery As String = "select {0}, {1} from {2} where {3} = @p1 and {4} > @p2"
  Private Const loadFresherQueryByKey As String = "select {0}, {1} from {2} where {3} = @p1 and {4} > @p2 and {5} = @p3 "
  Private Const deleteQuery As String = "Delete from {0} where {1} = @p1;"

  ''' <summary>
  ''' Set only after the create statement has run without throwing, so a failed attempt is retried
  ''' on the next call. The flag lives per process, so each new process reruns the if-not-exists
  ''' check once.
  ''' </summary>
  Private Shared DataStoreCreated As Boolean = False

  ''' <summary>
  ''' Probes the table with a cheap aggregate and returns False if the query throws for any reason.
  ''' It does not call CreateDataStore, so it neither creates the table nor fills in the connection
  ''' string.
  ''' </summary>
  Public Shared Function CanUse() As Boolean
    Dim query = "SELECT MAX({0}) FROM {1}"
    Try
      SQL.Q(BdItem.ProvanceCsfImagens, String.Format(query, ModifiedOn, DataStoreName), SQL.EmptyParam)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  Private Shared Sub CreateDataStore()
    If DataStoreCreated Then
      Return
    End If

    ' An empty connection string for this database is filled from the Imagens provider setting
    ' before any statement runs; a string already set elsewhere is kept.
    If SQL.GetConnectionString(BdItem.ProvanceCsfImagens) = "" Then
      SQL.SetConnectionString(BdItem.ProvanceCsfImagens, InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Imagens)
    End If

    ' The if-not-exists guard lets each process run this without failing on a table that already
    ' exists. Id is the only key; KeySuplement has no unique constraint, so several rows can share
    ' one value.
    SQL.X(BdItem.ProvanceCsfImagens, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} ({1} varchar(50) primary key , {2} varchar(200), {3} text , {4} varchar(200), {5} datetime, {6} varchar(50), {7} datetime, {8} varchar(50))".FormatWith(DataStoreName, PkField, TypeField, ModelField, KeySuplement, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy), SQL.EmptyParam)
    DataStoreCreated = True
  End Sub

  ''' <summary>
  ''' Id is the primary key, so the dictionary holds zero or one entry, keyed by Id.
  ''' </summary>
  Public Shared Function GetModelsByID(Of T)(ByVal id As String) As Dictionary(Of String, T)
    CreateDataStore()
    Dim serializer = New JsonSerializer(Of T)()
    Dim rows = LoadByID(id)
    Return rows.ToDictionary(Function(k) k.Key.ToString(), Function(v) serializer.DeserializeFromString(v.Value))
  End Function

  ''' <summary>
  ''' Returns every row whose KeySuplement equals key, whatever its TypeName, and deserializes each
  ''' as T.
  ''' </summary>
  Public Shared Function GetModels(Of T)(ByVal key As String) As Dictionary(Of String, T)
    CreateDataStore()
    Dim serializer = New JsonSerializer(Of T)()
    Dim rows = Load(key)
    Return rows.ToDictionary(Function(k) k.Key.ToString(), Function(v) serializer.DeserializeFromString(v.Value))
  End Function

  ''' <summary>
  ''' Returns Nothing, not an empty dictionary, when no row with this key was modified after
  ''' fresherThan. The precheck ignores TypeName while the load filters by it, so a key whose only
  ''' fresh rows are of another type gives an empty dictionary instead.
  ''' </summary>
  Public Shared Function GetModels(Of T)(ByVal key As String, ByVal fresherThan As Date) As Dictionary(Of String, T)
    CreateDataStore()
    If Not IsFresherThan(key, fresherThan) Then Return Nothing

    Dim serializer = New JsonSerializer(Of T)()
    Dim rows = Load(Of T)(key, fresherThan)
    Return rows.ToDictionary(Function(k) k.Key.ToString(), Function(v) serializer.DeserializeFromString(v.Value))
  End Function

  ''' <summary>
  ''' Filters by GetType(T).Name, the simple name without namespace, so types that share a simple
  ''' name share rows.
  ''' </summary>
  Public Shared Function GetModels(Of T)() As Dictionary(Of String, T)
    CreateDataStore()
    Dim serializer = New JsonSerializer(Of T)()
    Dim rows = Load(Of T)()
    Return rows.ToDictionary(Function(k) k.Key.ToString(), Function(v) serializer.DeserializeFromString(v.Value))
  End Function

  ''' <summary>
  ''' Unlike the keyed overload there is no precheck, so when no row is fresh the result is an empty
  ''' dictionary.
  ''' </summary>
  Public Shared Function GetModels(Of T)(ByVal fresherThan As Date) As Dictionary(Of String, T)
    CreateDataStore()

    Dim serializer = New JsonSerializer(Of T)()
    Dim rows = Load(Of T)(fresherThan)
    Return rows.ToDictionary(Function(k) k.Key.ToString(), Function(v) serializer.DeserializeFromString(v.Value))
  End Function

  ''' <summary>
  ''' When no row has this key, LoadValue yields an empty string and a new T is returned without
  ''' being saved. With several rows on one key, whichever row the query returns first is used,
  ''' because the query sets no order.
  ''' </summary>
  Public Shared Function GetModelOrNew(Of T As New)(ByVal key As String) As T
    CreateDataStore()
    Dim serializer = New JsonSerializer(Of T)()
    Dim model = LoadValue(key)
    If String.IsNullOrWhiteSpace(model) Then Return New T()
    Return serializer.DeserializeFromString(model)
  End Function

  ''' <summary>
  ''' Matches by Id and also refreshes TypeName and ModifiedOn. This never inserts, so an unknown Id
  ''' writes nothing.
  ''' </summary>
  Public Shared Sub Update(Of T)(ByVal id As String, ByVal value As T)
    CreateDataStore()
    Dim newModel = New JsonSerializer(Of T)().SerializeToString(value)
    SQL.X(BdItem.ProvanceCsfImagens, updateQueryByID.FormatWith(DataStoreName, ModelField, TypeField, ModifiedOn, PkField),
        SQL.Parameter("json", newModel),
        SQL.Parameter("Name", GetType(T).Name),
        SQL.Parameter("id", id))
  End Sub

  ''' <summary>
  ''' Moves a row to newKey only if its current KeySuplement equals keyToIgnore; otherwise nothing
  ''' changes, including when the stored value is NULL. ModifiedOn is left as it is.
  ''' </summary>
  Public Shared Sub UpdateKeySuplement(ByVal id As String, ByVal newKey As String, ByVal keyToIgnore As String)
    CreateDataStore()
    Dim query As String = "update {0} set KeySuplement = @newKey where {1} = @id and KeySuplement = @keyToIgnore"
    SQL.X(BdItem.ProvanceCsfImagens, query.FormatWith(DataStoreName, PkField),
                                                SQL.Parameter("newKey", newKey),
                                                SQL.Parameter("id", id),
                                                SQL.Parameter("keyToIgnore", keyToIgnore)
        )
  End Sub

  ''' <summary>
  ''' CreatedOn and ModifiedOn both take the server time, and CreatedBy and ModifiedBy stay NULL.
  ''' Reusing an existing Guid fails on the primary key.
  ''' </summary>
  Public Shared Sub Insert(Of T)(ByVal value As T, ByVal id As Guid, ByVal key As String)
    CreateDataStore()
    Dim newModel = New JsonSerializer(Of T)().SerializeToString(value)
    SQL.X(BdItem.ProvanceCsfImagens, insertQuery.FormatWith(DataStoreName, PkField, ModelField, TypeField, KeySuplement, CreatedOn, ModifiedOn),
          SQL.Parameter("id", id.ToString()),
          SQL.Parameter("json", newModel),
          SQL.Parameter("name", GetType(T).Name),
          SQL.Parameter("key", key)
        )
  End Sub

  ''' <summary>
  ''' Upserts by KeySuplement, not by Id. If any row has this key, every such row gets the new JSON
  ''' and type name and keeps its Id, so the id argument is used only when inserting.
  ''' </summary>
  Public Shared Sub UpsertWithKeySuplement(Of T)(ByVal value As T, ByVal id As Guid, ByVal key As String)
    CreateDataStore()
    Dim newModel = New JsonSerializer(Of T)().SerializeToString(value)
    Dim alreadyExist = SQL.Q(BdItem.ProvanceCsfImagens, selectWithKeySuplementQuery.FormatWith(PkField, DataStoreName, KeySuplement),
                      SQL.Parameter("key", key)
                      )
    ' FirstCell returns the Id of the first matching row, or the empty default when none matches.
    If alreadyExist.FirstCell("") = "" Then
      Insert(value, id, key)
      Return
    End If
    SQL.X(BdItem.ProvanceCsfImagens, udatetWithKeySuplementQuery.FormatWith(DataStoreName, ModelField, TypeField, ModifiedOn, KeySuplement, key),
          SQL.Parameter("json", newModel),
          SQL.Parameter("name", GetType(T).Name),
          SQL.Parameter("key", key)
        )
  End Sub


  ''' <summary>
  ''' Each matching row yields 1, so the first cell is 1 when any row with this key has ModifiedOn
  ''' after validity, and falls back to 0 otherwise. TypeName is not checked.
  ''' </summary>
  Private Shared Function IsFresherThan(ByVal key As String, ByVal validity As Date) As Boolean
    ' The date is sent as invariant-culture text in yyyyMMdd form, which SQL Server reads the same
    ' under any language setting, and milliseconds are kept for the comparison.
    Dim dt = SQL.Q(BdItem.ProvanceCsfImagens, tooOldQuery.FormatWith(DataStoreName, KeySuplement),
                   SQL.Parameter("key", key),
                   SQL.Parameter("validity", validity.ToString("yyyyMMdd HH:mm:ss.fff", CultureInfo.InvariantCulture)))
    Return dt.FirstCell(0) > 0
  End Function

  Private Shared Function LoadValue(ByVal key As String) As String
    Dim dt = SQL.Q(BdItem.ProvanceCsfImagens, loadValueQuery.FormatWith(ModelField, DataStoreName, KeySuplement), SQL.Parameter("p1", key))
    Return dt.FirstCell("")
  End Function

  ''' <summary>
  ''' Selects Id then JSON, which become the dictionary's key and value.
  ''' </summary>
  Private Shared Function Load(ByVal key As String) As Dictionary(Of String, String)
    Dim dt = SQL.Q(BdItem.ProvanceCsfImagens, loadQuery.FormatWith(PkField, ModelField, DataStoreName, KeySuplement), SQL.Parameter("p1", key))
    Return dt.ToDictionary(Of String, String)()
  End Function

  Private Shared Function Load(Of T)() As Dictionary(Of String, String)
    Dim dt = SQL.Q(BdItem.ProvanceCsfImagens, loadQuery.FormatWith(PkField, ModelField, DataStoreName, TypeField), SQL.Parameter("p1", GetType(T).Name))
    Return dt.ToDictionary(Of String, String)()
  End Function

  Private Shared Function Load(Of T)(ByVal validity As Date) As Dictionary(Of String, String)
    Dim dt = SQL.Q(BdItem.ProvanceCsfImagens, loadFresherQuery.FormatWith(PkField, ModelField, DataStoreName, TypeField, ModifiedOn),
      SQL.Parameter("p1", GetType(T).Name),
      SQL.Parameter("p2", validity.ToString("yyyyMMdd HH:mm:ss.fff", CultureInfo.InvariantCulture)))
    Return dt.ToDictionary(Of String, String)()
  End Function


  ''' <summary>
  ''' Filters by type name, modification time and KeySuplement together.
  ''' </summary>
  Private Shared Function Load(Of T)(ByVal key As String, ByVal validity As Date) As Dictionary(Of String, String)
    Dim dt = SQL.Q(BdItem.ProvanceCsfImagens, loadFresherQueryByKey.FormatWith(PkField, ModelField, DataStoreName, TypeField, ModifiedOn, KeySuplement),
      SQL.Parameter("@p1", GetType(T).Name),
      SQL.Parameter("@p2", validity.ToString("yyyyMMdd HH:mm:ss.fff", CultureInfo.InvariantCulture)),
      SQL.Parameter("@p3", key))
    Return dt.ToDictionary(Of String, String)()
  End Function

  ''' <summary>
  ''' Reuses the load template with Id as both the selected key and the filter column.
  ''' </summary>
  Private Shared Function LoadByID(ByVal id As String) As Dictionary(Of String, String)
    Dim dt = SQL.Q(BdItem.ProvanceCsfImagens, loadQuery.FormatWith(PkField, ModelField, DataStoreName, PkField), SQL.Parameter("p1", id))
    Return dt.ToDictionary(Of String, String)()
  End Function

  ''' <summary>
  ''' Removes every row with this KeySuplement, whatever its type. It skips CreateDataStore, so it
  ''' relies on an earlier call having created the table and set the connection string.
  ''' </summary>
  Public Shared Sub Delete(ByVal key As String)
    SQL.X(BdItem.ProvanceCsfImagens, deleteQuery.FormatWith(DataStoreName, KeySuplement),
                                                SQL.Parameter("p1", key)
        )
  End Sub
End Class
