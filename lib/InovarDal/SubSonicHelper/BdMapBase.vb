Imports System.Collections.Generic
Imports System.Web.Script.Serialization
Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace SubSonicHelper
''' <summary>
''' One string-to-string map per MasterKey, kept as a single serialized row (Item, Valor) of H_CorrespondenciasHorarios
''' in the GalmelioEntidades database, where the timetable importers keep what each imported name maps to. Each
''' subclass only chooses the key. A snapshot is the map stored under "MasterKey#data".
''' </summary>
Public MustInherit Class BdMapBase

    Private D As Dictionary(Of String, String)
    Private Const table_name As String = "H_CorrespondenciasHorarios"
    Private Shared table_created As Boolean = False

    Protected MustOverride ReadOnly Property MasterKey As String

    ''' <summary>
    ''' Loads the map at most once per instance. Text that is not JSON is read as "key=value;key=value".
    ''' </summary>
    Protected Sub LoadData()
        If D IsNot Nothing Then Return
        D = Parse(ReadValor(MasterKey))
    End Sub

    ''' <summary>
    ''' Drops the mappings whose target is not among the ids given (entities that no longer exist), and saves the map
    ''' when that removed any.
    ''' </summary>
    Protected Sub CleanMissingEntities(ids As IEnumerable(Of String))
        LoadData()
        Dim existing As New HashSet(Of String)(ids)
        Dim gone As New List(Of String)
        For Each kv In D
            If Not existing.Contains(kv.Value) Then gone.Add(kv.Key)
        Next
        For Each key In gone
            D.Remove(key)
        Next
        If gone.Count > 0 Then SaveToBd(MasterKey)
    End Sub

    ''' <summary>When the key is absent the value is left untouched, so the caller's default is what comes back.</summary>
    Protected Sub TryGetFor(key As String, ByRef value As String)
        LoadData()
        If D.ContainsKey(key) Then value = D(key)
    End Sub

    ''' <summary>Sets one mapping; it reaches the database only when saveToDB is True.</summary>
    Protected Sub SetFor(key As String, value As String, saveToDB As Boolean)
        LoadData()
        D(key) = value
        If saveToDB Then SaveToBd(MasterKey)
    End Sub

    Protected Sub TakeSnapshot(data As String)
        LoadData()
        SaveToBd(MasterKey & "#" & data)
    End Sub

    ''' <summary>Replaces the current map with the named snapshot, then saves it as the current map.</summary>
    Protected Sub UpdateToSnapshot(data As String)
        D = Parse(ReadValor(MasterKey & "#" & data))
        SaveToBd(MasterKey)
    End Sub

    Private Shared Function Parse(ser As String) As Dictionary(Of String, String)
        If String.IsNullOrEmpty(ser) Then Return New Dictionary(Of String, String)()
        Try
            Return New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, String))(ser)
        Catch ex As Exception
            Dim map As New Dictionary(Of String, String)()
            For Each part In ser.Split(";"c)
                If part = "" Then Continue For
                Dim kv = part.Split("="c)
                map(kv(0)) = If(kv.Length < 2, "", kv(1))
            Next
            Return map
        End Try
    End Function

    Private Shared Function ReadValor(item As String) As String
        EnsureTableCreated()
        Dim dt = SQL.Q(BdItem.GalmelioEntidades, "select Valor from " & table_name & " where Item = @item", SQL.Parameter("item", item))
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return ""
        Return CStr(dt.Rows(0)(0))
    End Function

    Private Sub SaveToBd(item As String)
        EnsureTableCreated()
        Dim valor As String = New JavaScriptSerializer().Serialize(D)
        SQL.X(BdItem.GalmelioEntidades, "if not exists (select Item from " & table_name & " where Item = @item) insert into " & table_name &
              " (Item, Valor) values (@item, @valor) else update " & table_name & " set Valor = @valor where Item = @item",
              SQL.Parameter("item", item), SQL.Parameter("valor", valor))
    End Sub

    ''' <summary>Runs once per process: creates the table when the database has none.</summary>
    Private Shared Sub EnsureTableCreated()
        If table_created Then Return
        SQL.X(BdItem.GalmelioEntidades, "if not exists (select * from INFORMATION_SCHEMA.tables where table_name = '" & table_name & "') " &
              "create table dbo." & table_name & " (PK_ProgressoImportacao int identity primary key, Item varchar(1000) not null, Valor text not null)")
        table_created = True
    End Sub

End Class
End Namespace
