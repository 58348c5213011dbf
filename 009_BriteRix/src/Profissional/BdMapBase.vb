' Keeps a string-to-string dictionary in memory for each subclass and stores it as one serialized
' Valor in a shared SQL table, in the row whose Item is the subclass's MasterKey. LoadData reads
' that row once per instance. TryGetFor reads the dictionary, and SetFor changes it and writes the
' whole dictionary back straight away. TakeSnapshot copies the current dictionary into a second
' row keyed MasterKey#data, and UpdateToSnapshot loads that copy and makes it the live row again.
' EnsureTableCreated prepares the table once per process, before any query that reads or writes
' through the shared flag.
Imports System.Collections.Generic
Imports MilaLia.Core.SQL
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace Profissional
Public MustInherit Class BdMapBase

    ''' <summary>
    ''' Nothing until LoadData runs. Every member that touches D calls LoadData first or assumes the
    ''' subclass constructor already did.
    ''' </summary>
    Private D As Dictionary(Of String, String)
    Private Const table_name As String = "H_CorrespondenciasHorariosProfissional"
    ''' <summary>
    ''' Shared by all subclasses, so the rename, create and resize steps run once per process
    ''' whichever map is used first.
    ''' </summary>
    Private Shared table_created As Boolean = False

    Protected MustOverride ReadOnly Property MasterKey As String

    Protected Sub LoadData()
        ' Once loaded, the dictionary is not read again, so changes made to the row elsewhere
        ' afterwards are not seen by this instance.
        If D IsNot Nothing Then Return
        Dim ser As String = GetValorProgressoImportacao()
        Try
            D = ser.Deserialize(Of Dictionary(Of String, String))()
        Catch ex As Exception
            ' Fallback when deserialization throws: the text is read as semicolon-separated
            ' key=value parts. For example "a=1;b=;c=2=9" gives a→1, b→"", c→2, because anything
            ' after a second "=" is dropped. A part with no "=" maps to an empty value, and a
            ' repeated key keeps its last value.
            D = New Dictionary(Of String, String)()
            For Each line In ser.Split(";"c)
                If line = "" Then Continue For
                Dim linesplit = Split(line, "=")
                Dim key As String = If(linesplit.Count() < 1, "", linesplit(0))
                Dim val As String = If(linesplit.Count() < 2, "", linesplit(1))
                D(key) = val
            Next
        End Try
    End Sub

    ''' <summary>
    ''' value is left untouched when the key is absent, so the caller's initial value acts as the
    ''' default. Subclasses pass Integer variables, which VB converts to and from the stored text.
    ''' </summary>
    Protected Sub TryGetFor(key As String, ByRef value As String)
        LoadData()
        If D.ContainsKey(key) Then
            value = D(key)
        End If
    End Sub

    ''' <summary>
    ''' Each call writes the full dictionary back, so setting n entries costs n upserts.
    ''' </summary>
    Protected Sub SetFor(key As String, value As String)
        LoadData()
        D(key) = value
        SaveToBd()
    End Sub

    ''' <summary>
    ''' Values are inserted with String.Format, not parameters. Callers double single quotes in the
    ''' text they insert, for example in the serialized dictionary and the snapshot key.
    ''' </summary>
    Private Const qSelect As String = "select Valor from {0} where Item = '{1}'"
    Private Const qResize As String = "alter table {0} ALTER COLUMN Item varchar(1000)"
    Private Const qRename As String = "if exists (select * from INFORMATION_SCHEMA.tables where table_name = 'H_CorrespondenciasGpUntisProfissional') exec sp_rename 'H_CorrespondenciasGpUntisProfissional', '{0}'"
    Private Const qCreate As String = "if not exists (select * from INFORMATION_SCHEMA.tables where table_name = '{0}') create table dbo.{0} (PK_ProgressoImportacao int identity primary key,Item varchar(1000) not null,Valor text not null)"
    ''' <summary>
    ''' Inserts a row for the Item when none exists and otherwise overwrites its Valor. This keeps
    ''' at most one row per key as long as only this code writes.
    ''' </summary>
    Private Const qUpsert As String = "if not exists (select Item from {0} where Item = '{1}') insert into {0} values ('{1}', '{2}') else update {0} set Valor = '{2}' where Item = '{1}'"

    Private Function GetValorProgressoImportacao() As String
        EnsureTableCreated()
        ' A missing row yields "", which LoadData turns into an empty dictionary through the
        ' fallback parser.
        Return Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, String.Format(qSelect, table_name, MasterKey)).FirstCell(Of String)("")
    End Function

    Private Sub SaveToBd()
        EnsureTableCreated()
        Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, String.Format(qUpsert, table_name, MasterKey, D.Serialize().Replace("'", "''")))
    End Sub

    Protected Sub TakeSnapshot(data As String)
        ' For example, MasterKey "Salas2020" and data "v1" give the snapshot Item "Salas2020#v1".
        SnapShotToBd(MasterKey + "#" + data)
    End Sub

    ''' <summary>
    ''' Replaces the in-memory dictionary with the snapshot and saves it under MasterKey. A missing
    ''' or empty snapshot leaves both the dictionary and the live row unchanged.
    ''' </summary>
    Protected Sub UpdateToSnapshot(data As String)
        Dim ser As String = Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _
                              qSelect.FormatWith(table_name, (MasterKey + "#" + data).Replace("'", "''"))).FirstCell(Of String)("")
        If String.IsNullOrEmpty(ser) Then Return
        Try
            D = ser.Deserialize(Of Dictionary(Of String, String))()
        Catch ex As Exception
            D = New Dictionary(Of String, String)()
            For Each line In ser.Split(";"c)
                If line = "" Then Continue For
                ' Unlike LoadData, parts without "=" are skipped here instead of being stored with
                ' an empty value.
                If line.Contains("=") = False Then Continue For
                Dim strkey As String = Split(line, "=")(0)
                Dim strval As String = Split(line, "=")(1)
                D(strkey) = strval
            Next
        End Try
        SaveToBd()
    End Sub

    Private Sub SnapShotToBd(key As String)
        EnsureTableCreated()
        Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, String.Format(qUpsert, table_name, key.Replace("'", "''"), D.Serialize().Replace("'", "''")))
    End Sub

    Private Shared Sub EnsureTableCreated()
        ' The order matters: the table is renamed from the older name if it exists, created if
        ' still absent, then Item is widened to 1000 characters for tables created before that
        ' width.
        If table_created Then Return

        Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, String.Format(qRename, table_name))
        Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, String.Format(qCreate, table_name))
        Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, String.Format(qResize, table_name))
        ' The flag is set only after all three statements return, so a failure makes the next call
        ' try again.
        table_created = True
    End Sub

End Class
End Namespace
