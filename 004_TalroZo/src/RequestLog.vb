Imports MilaLia.Core
Imports MilaLia.Core.Extensions

Public Class RequestLog

    Const DataStoreName As String = "_GenericLog"

    ' Makes sure a store called "_GenericLog" is created in our database.
    Shared DataStoreCreated As Boolean = False
    ''' <summary>
    ''' After the first call succeeds, the flag makes later calls in the same process skip the
    ''' create statement.
    ''' </summary>
    Private Shared Sub CreateDataStore()
        If DataStoreCreated Then Return

        ' The table is only created when it does not exist yet
        SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident,
            ("if not exists (select table_name from information_schema.tables where table_name = '{0}')" &
             "create table dbo.{0} (Pk_GenericLog int identity primary key, Category varchar(100), Log text, " &
             "LogTime datetime)").FormatWith(DataStoreName), SQL.EmptyParam)

        DataStoreCreated = True
    End Sub


    Public Shared Sub Log(ByVal request As String)
        Log("Generic", request)
    End Sub

    ''' <summary>
    ''' The category is the full type name, and the request is serialized as text with
    ''' TypeSerializer.Dump.
    ''' </summary>
    Public Shared Sub Log(Of T)(ByVal request As T)
        Log(GetType(T).FullName, ServiceStack.Text.TypeSerializer.Dump(request))
    End Sub

    ''' <summary>
    ''' Quotes are doubled so the text fits inside a SQL string literal, for example it's becomes
    ''' it''s. The values fill Category, Log and LogTime in column order.
    ''' </summary>
    Public Shared Sub Log(ByVal category As String, ByVal request As String)
        ' First we make sure that our data store exists...
        CreateDataStore()

        ' And then insert something in it.
        SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, "insert into {0} values ('{1}', '{2}', getdate())".FormatWith(DataStoreName, Replace(category, "'", "''"), Replace(request, "'", "''")), SQL.EmptyParam)
    End Sub
End Class
