' Writes and queries task log records kept in two stores: the Log table of
' DALEducacaoFormacaoAdultos (live) and the Log table of DALIMAGENS (archive). Every SetLog
' overload funnels into the four-argument one, which stamps each row with the IP and the
' user-plus-revision string fixed in the constructor. DataTables are also attached as serialized
' file bytes. Reads are keyed by the task name stored in Tipo: the existence and last-run checks
' consult the live table before the archive, and the CanRunTask overloads build scheduling rules
' on top of them.
Imports InovarDal
Imports InovarDal.DALEducacaoFormacaoAdultos.DB
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports ServiceStack
Imports ServiceStack.Text
Imports MilaLia.Core
Imports System.Web
Imports System.IO
Imports System.ComponentModel


Namespace EducacaoFormacaoAdultos

    Public Class LogService
        ''' <summary>
        ''' Both fields are set once in the constructor and written to every row by the
        ''' four-argument SetLog.
        ''' </summary>
        Protected _utilizador As String
        Protected _ip As String

        Public Sub New(utilizador As String, ip As String)
            ' The user name is cut to 44 characters before the suffix is added. For example,
            ' "maria" with assembly revision 12 becomes "maria r12", so each stored row also
            ' records the revision that wrote it.
            _utilizador = Left(utilizador, 44)
            _utilizador += " r" & My.Application.Info.Version.Revision
            _ip = ip
        End Sub

        Public Sub SetLog(task As String)
            SetLog(task, "", Nothing, "")
        End Sub

        ''' <summary>
        ''' All other SetLog overloads end here, so overriding this method changes what every
        ''' overload does. The composed user string is passed to Save rather than assigned to a
        ''' column here.
        ''' </summary>
        Public Overridable Sub SetLog(task As String, description As String, Optional file As Byte() = Nothing, Optional fileName As String = "")
            Dim l As New Log
            l.Ip = _ip
            l.Tipo = task
            l.Descricao = description
            l.Ficheiro = file
            l.NomeFicheiro = fileName
            l.Save(_utilizador)
        End Sub

        ''' <summary>
        ''' An empty table is not logged at all. A missing TableName is set to the task name before
        ''' serializing, which changes the caller's table. When the description is blank, the
        ''' serialized text becomes the description, so GetLogAsDataTable can still rebuild the
        ''' table from it if the attachment cannot be read.
        ''' </summary>
        Public Sub SetLog(task As String, description As String, dt As DataTable)
            If dt.Rows().Count = 0 Then Exit Sub
            If dt.TableName = "" Then dt.TableName = task

            Dim dts = dt.Serialize
            Dim des As String = description
            If des.Trim = "" Then des = dts
            Dim fn As String = ""
            Try
                ' The serialized text goes through a temp file and is read back as bytes for the
                ' Ficheiro column, stored under the name task.xml. If any step fails, the entry is
                ' still written, just without the attachment.
                fn = My.Computer.FileSystem.GetTempFileName()
                IO.File.WriteAllText(fn, dts)
                SetLog(task, des, IO.File.ReadAllBytes(fn), $"{task}.xml")
            Catch ex As Exception
                SetLog(task, des, Nothing, "")
            Finally
                ' The temp file is removed whether or not logging succeeded. fn stays empty if
                ' GetTempFileName itself failed, and the delete is then skipped.
                If fn <> "" AndAlso IO.File.Exists(fn) Then IO.File.Delete(fn)
            End Try
        End Sub

        Public Sub SetLog(task As String, dt As DataTable)
            SetLog(task, "", dt)
        End Sub

        ''' <summary>
        ''' Stores the record's XML as the description. If ToXML throws, the exception text is
        ''' logged under the same task instead, so a serialization failure becomes a log entry
        ''' rather than an exception.
        ''' </summary>
        Public Sub SetLog(Of T As {RecordBase(Of T), New})(task As String, table As RecordBase(Of T))
            Try
                SetLog(task, table.ToXML)
            Catch ex As Exception
                SetLog(task, ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Writes one separate log entry per record, in enumeration order.
        ''' </summary>
        Public Sub SetLog(Of T As {RecordBase(Of T), New})(task As String, table As IEnumerable(Of RecordBase(Of T)))
            For Each e As RecordBase(Of T) In table
                SetLog(Of T)(task, e)
            Next
        End Sub

        ''' <summary>
        ''' Deletes rows by task name in both the live and the archive tables, so TaskAlreadyRunned
        ''' reports False for the task until new entries are written.
        ''' </summary>
        Public Overridable Sub DeleteLog(task As String)
            DALEducacaoFormacaoAdultos.Log.Delete(DALEducacaoFormacaoAdultos.Log.Columns.Tipo, task)
            DALIMAGENS.Log.Delete(DALIMAGENS.Log.Columns.Tipo, task)
        End Sub

        ''' <summary>
        ''' Looks up the live table only; archived entries are not consulted.
        ''' </summary>
        Public Overridable Function GetLogDescription(task As String) As String
            Dim l As New Log(Log.Columns.Tipo, task)
            Return l.Descricao
        End Function

        ''' <summary>
        ''' Only live-table IDs are used; the archive tuple is skipped by the LogType check. Each
        ''' description is decoded as SubSonic XML, then as JSON, then with the generic Deserialize.
        ''' If all three fail, the entry is still returned with Obj = Nothing. Any other error
        ''' silently ends the loop and returns the items collected so far.
        ''' </summary>
        Public Function GetLogAsSubSonicWithdDetails(Of T As {RecordBase(Of T), New})(task As String) As IEnumerable(Of LogItem)
            Dim items As New List(Of LogItem)
            Try
                For Each k In GetLogIDsFromLogAndArchivedLog(task)
                    If k.Item1 = LogType.Log AndAlso k.Item2.Count > 0 Then
                        Dim l As LogCollection = New LogCollection().Where(Log.Columns.Pk_Log, SubSonic.Comparison.In, k.Item2).Load()

                        For Each registo In l
                            Dim obj As Object = Nothing
                            Try
                                obj = New RecordBase(Of T)().NewFromXML(registo.Descricao)
                            Catch ex As Exception
                                Try
                                    obj = registo.Descricao.FromJson(Of T)
                                Catch ex2 As Exception
                                    Try
                                        obj = registo.Descricao.Deserialize(Of T)
                                    Catch ex3 As Exception

                                    End Try
                                End Try
                            End Try
                            items.Add(New LogItem With {.CreatedBy = registo.CreatedBy, .CreatedOn = registo.CreatedOn,
                                                        .IP = registo.Ip, .Obj = obj})
                        Next
                    End If
                Next
            Catch
            End Try

            Return items
        End Function

        ''' <summary>
        ''' Loads an archived entry by primary key and writes its attachment into the given folder
        ''' before parsing; the written file is not deleted afterwards.
        ''' </summary>
        Public Function GetLogAsDataTableFromArchiveTo(path As String, id As Integer) As DataTable
            Dim l As New DALIMAGENS.Log(id)
            Return GetLogAsDataTable(l.Ficheiro, path, l.NomeFicheiro, l.Descricao)
        End Function

        Public Function GetLogAsDataTableFromArchive(id As Integer) As DataTable
            Dim l As New DALIMAGENS.Log(id)
            Return GetLogAsDataTable(l.Ficheiro, l.NomeFicheiro, l.Descricao)
        End Function


        ''' <summary>
        ''' Uses the user's temp directory as the target folder.
        ''' </summary>
        Protected Function GetLogAsDataTable(file As Byte(), filename As String, description As String) As DataTable
            Return GetLogAsDataTable(file, My.Computer.FileSystem.SpecialDirectories.Temp, filename, description)
        End Function

        ''' <summary>
        ''' Joins the folder and file name with a backslash and collapses doubled backslashes, e.g.
        ''' C:\Temp\ plus x.xml gives C:\Temp\\x.xml, which becomes C:\Temp\x.xml. The attachment is
        ''' written there, read back as text and deserialized. On any failure (no attachment, bad
        ''' path, bad content) the description text is tried next, and if that also fails an empty
        ''' DataTable is returned.
        ''' </summary>
        Private Function GetLogAsDataTable(file As Byte(), path As String, filename As String, description As String) As DataTable
            Try
                Dim fullpath As String = $"{path}\{filename}"
                fullpath = fullpath.Replace("\\", "\")

                IO.File.WriteAllBytes(fullpath, file)
                Dim dts As String = IO.File.ReadAllText(fullpath)
                Return dts.Deserialize(Of DataTable)
            Catch

            End Try

            Try
                Return description.Deserialize(Of DataTable)
            Catch
            End Try

            Return New DataTable
        End Function

        Private Enum LogType
            Archived
            Log
        End Enum
        ''' <summary>
        ''' Returns two tuples, live first and archive second. Each holds the primary keys (aliased
        ''' PK) of the rows with that Tipo, queried in ascending CreatedOn order.
        ''' </summary>
        Private Function GetLogIDsFromLogAndArchivedLog(taskID As String) As List(Of Tuple(Of LogType, List(Of Integer)))
            Dim bigList As New List(Of Tuple(Of LogType, List(Of Integer)))

            Using dtLogs As DataTable = DALEducacaoFormacaoAdultos.DB.Select(DALEducacaoFormacaoAdultos.Log.Columns.Pk_Log & " PK").From(DALEducacaoFormacaoAdultos.Log.Schema).Where(Log.Columns.Tipo).IsEqualTo(taskID).OrderAsc(Log.Columns.CreatedOn).ExecuteDataSet.Tables(0)
                bigList.Add(Tuple.Create(Of LogType, List(Of Integer))(LogType.Log, dtLogs.Distinct("PK")))
            End Using

            Using dtArchivedLogs As DataTable = DALIMAGENS.DB.Select(DALIMAGENS.Log.Columns.Pk_Log & " PK").From(DALIMAGENS.Log.Schema).Where(DALIMAGENS.Log.Columns.Tipo).IsEqualTo(taskID).OrderAsc(DALIMAGENS.Log.Columns.CreatedOn).ExecuteDataSet.Tables(0)
                bigList.Add(Tuple.Create(Of LogType, List(Of Integer))(LogType.Archived, dtArchivedLogs.Distinct("PK")))
            End Using

            Return bigList
        End Function

        ''' <summary>
        ''' Returns True as soon as either store holds an entry for the task. The live table is
        ''' checked first, so the archive query runs only when the live table has none.
        ''' </summary>
        Public Overridable Function TaskAlreadyRunned(task As String) As Boolean
            Dim l As New Log(Log.Columns.Tipo, task)
            If Not l.IsNew Then Return True


            Dim archived As New DALIMAGENS.Log(DALIMAGENS.Log.Columns.Tipo, task)
            If Not archived.IsNew Then Return True

            Return False
        End Function

        ''' <summary>
        ''' The newest CreatedOn in the live table wins outright; the archive is queried only when
        ''' the live table has no row for the task. Each query takes TOP 1 ordered by CreatedOn
        ''' descending to get the latest run, and passes the year-1900 date to FirstCell as its
        ''' default.
        ''' </summary>
        Public Overridable Function TaskLastRunned(task As String) As DateTime
            Using dt As DataTable = DALEducacaoFormacaoAdultos.DB.Select("TOP 1 " & DALEducacaoFormacaoAdultos.Log.Columns.CreatedOn).
                           From(DALEducacaoFormacaoAdultos.Log.Schema).
                           Where(DALEducacaoFormacaoAdultos.Log.Columns.Tipo).IsEqualTo(task).
                           OrderDesc(DALEducacaoFormacaoAdultos.Log.Columns.CreatedOn).ExecuteDataSet.Tables(0)
                If dt.Rows.Count > 0 Then Return dt.FirstCell(Of DateTime)(New DateTime(1900, 1, 1))
            End Using

            Using dtImagens As DataTable = DALIMAGENS.DB.Select("TOP 1 " & DALIMAGENS.Log.Columns.CreatedOn).
                           From(DALIMAGENS.Log.Schema).
                           Where(DALIMAGENS.Log.Columns.Tipo).IsEqualTo(task).
                           OrderDesc(DALIMAGENS.Log.Columns.CreatedOn).ExecuteDataSet.Tables(0)
                Return dtImagens.FirstCell(Of DateTime)(New DateTime(1900, 1, 1))
            End Using

        End Function

        ''' <summary>
        ''' Allows the task only when it has never been logged in either store.
        ''' </summary>
        Public Function CanRunTask(task As String) As Boolean
            Return Not TaskAlreadyRunned(task)
        End Function

        ''' <summary>
        ''' DateDiff with DateInterval.Day counts calendar-day boundaries, not full 24-hour periods.
        ''' A run at 23:00 and a check at 01:00 the next day differ by 1, so everyXDays = 1 already
        ''' allows it. A task with no entries is compared against the year-1900 default passed to
        ''' FirstCell.
        ''' </summary>
        Public Function CanRunTask(task As String, everyXDays As Integer) As Boolean
            Dim lastRunned = TaskLastRunned(task)
            Return DateDiff(DateInterval.Day, lastRunned, Now) >= everyXDays
        End Function

        ''' <summary>
        ''' Compares calendar dates only, ignoring time. The task is allowed when the last run fell
        ''' on or before maxDateAllowed's day, so a last run late on that same day still passes.
        ''' </summary>
        Public Function CanRunTask(task As String, maxDateAllowed As DateTime) As Boolean
            Return TaskLastRunned(task).Date <= maxDateAllowed.Date
        End Function

    End Class
End Namespace
