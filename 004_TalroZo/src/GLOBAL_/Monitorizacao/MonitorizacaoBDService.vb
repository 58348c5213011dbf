' Collects storage figures for each database from SQL Server for monitoring. ObterLogs walks the
' requested BdItem values and skips those without a connection string. For the rest it calls
' DaLogTamanhoBD, which queries sys.database_files for the data and log sizes in MB and reads the
' server properties for the version, then fills a LogTamanhoBD. The result is a dictionary keyed
' by database, and EndPointObj wraps such entries with a nif for an API payload.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]
Namespace GLOBAL_.Monitorizacao


    Public Class MonitorizacaoBDService

#Region "BD Tamanho"
        Public Class LogTamanhoBD
            Public Property TimeStamp As DateTime
            Public Property VersaoBD As String
            Public Property BDTamanho As Integer
            Public Property BDLivre As Integer
            Public Property BDOcupado As Integer
            Public Property BDMaximo As Integer?
            Public Property LogsTamanho As Integer
            Public Property LogsLivre As Integer
            Public Property LogsOcupado As Integer
            Public Property LogsMaximo As Integer?
            ''' <summary>
            ''' Must run after the totals and free space are set, because the occupied figures are
            ''' derived from them: BDTamanho 500 and BDLivre 120 give BDOcupado 380.
            ''' </summary>
            Protected Friend Sub ActualizaValoresCalculados()
                BDOcupado = BDTamanho - BDLivre
                LogsOcupado = LogsTamanho - LogsLivre
            End Sub
            Public Overrides Function ToString() As String
                Return String.Format("{0}- Dados: Total {1} MB; Ocupado {2} MB; Livre {3} MB; Logs: Total {4} MB; Ocupado {5} MB; Livre {6} MB",
                                     TimeStamp.ToString("yyyy-MM-dd HH:mm:ss.fff"),
                                     BDTamanho, BDOcupado, BDLivre,
                                     LogsTamanho, LogsOcupado, LogsLivre)
            End Function
        End Class

        Public Shared Function ObterLogs() As Dictionary(Of BdItem, LogTamanhoBD)
            ' Requests every defined BdItem value.
            Return ObterLogs([Enum].GetValues(GetType(BdItem)).Cast(Of BdItem)())
        End Function

        Public Shared Function ObterLogs(BDs As IEnumerable(Of BdItem)) As Dictionary(Of BdItem, LogTamanhoBD)
            Dim logs As New Dictionary(Of BdItem, LogTamanhoBD)
            Dim versaoOS = ""
            ' The OS description is appended to each database's version text; if reading it fails,
            ' the suffix stays empty and collection continues.
            Try
                versaoOS = " | " & System.Environment.OSVersion.VersionString & "-" & System.Environment.OSVersion.Platform.ToString
            Catch
            End Try
            ' Distinct keeps a database listed twice from being queried twice. Databases for which
            ' DaLogTamanhoBD returns Nothing are left out of the dictionary rather than stored as
            ' Nothing.
            For Each bd In BDs.Distinct.ToList
                Dim conn = SQL.GetConnectionString(bd)
                If String.IsNullOrWhiteSpace(conn) Then
                Else
                    Dim l = DaLogTamanhoBD(bd)
                    If l IsNot Nothing Then
                        l.VersaoBD &= versaoOS
                        logs(bd) = l
                    End If
                End If
            Next
            Return logs
        End Function

        Private Shared Function DaLogTamanhoBD(bd As BdItem) As LogTamanhoBD
            ' Undefined enum values and databases that cannot be reached yield Nothing, which
            ' ObterLogs treats as absent.
            If Not [Enum].IsDefined(GetType(BdItem), bd) _
            OrElse Not MilaLia.Core.SQL.CanConnectTo(bd) Then
                Return Nothing
            End If

            ' size and max_size are counted in 8 KB pages, so integer division by 128 gives whole
            ' MB: 1000 pages give 7 MB, and a file under 128 pages rounds to 0 and is counted as 1
            ' MB. Free space is size minus FILEPROPERTY SpaceUsed, both in MB. The max_size values
            ' -1 and 268435456 become NULL, which SUM skips, so Max is NULL only when no file of
            ' that type has a numeric limit.
            Dim stateCommand = "SELECT" & _
               vbTab & "[Type] = " & _
               vbTab & vbTab & "CASE type " & _
               vbTab & vbTab & vbTab & "WHEN 0 THEN 'Data' " & _
               vbTab & vbTab & vbTab & "WHEN 1 THEN 'Log' " & _
               vbTab & vbTab & "END, " & _
               vbTab & "[Total] = " & _
               vbTab & vbTab & "SUM(CASE ceiling([size]/128) " & _
               vbTab & vbTab & vbTab & "WHEN 0 THEN 1 " & _
               vbTab & vbTab & vbTab & "ELSE ceiling([size]/128) " & _
               vbTab & vbTab & "END), " & _
               vbTab & "[Available] = " & _
               vbTab & vbTab & "SUM(CASE ceiling([size]/128) " & _
               vbTab & vbTab & vbTab & "WHEN 0 THEN (1 - CAST(FILEPROPERTY([name], 'SpaceUsed') as int) /128) " & _
               vbTab & vbTab & vbTab & "ELSE (([size]/128) - CAST(FILEPROPERTY([name], 'SpaceUsed') as int) /128) " & _
               vbTab & vbTab & "END), " & _
               vbTab & "[Max] = " & _
               vbTab & vbTab & "SUM(CASE [max_size] " & _
               vbTab & vbTab & vbTab & "WHEN -1 THEN NULL " & _
               vbTab & vbTab & vbTab & "WHEN 268435456 THEN NULL " & _
               vbTab & vbTab & vbTab & "ELSE [max_size]/128 " & _
               vbTab & vbTab & "END) " & _
               "FROM sys.database_files GROUP BY type ORDER BY [Type]"
            Dim Query = SQL.Q(bd, stateCommand, SQL.EmptyParam)
            ' With no file rows there are no figures, so the database is reported as missing.
            If Query.Rows.Count = 0 Then Return Nothing
            Dim log As New LogTamanhoBD() With {.TimeStamp = Now}
            For Each r As DataRow In Query.Rows
                Dim tot = r.Try("Total", 0)
                Dim livre = r.Try("Available", 0)
                Dim [max] = r.Try(Of Integer?)("Max", Nothing)
                ' Rows whose Type is not "Data" fill the log fields. Missing or null columns fall
                ' back to 0, or to Nothing for Max.
                If r.Try(Of String)("Type", "") = "Data" Then
                    log.BDTamanho = tot
                    log.BDLivre = livre
                    log.BDMaximo = [max]
                Else
                    log.LogsTamanho = tot
                    log.LogsLivre = livre
                    log.LogsMaximo = [max]
                End If
            Next

            stateCommand = "SELECT SERVERPROPERTY('productversion') AS Versao, SERVERPROPERTY('productlevel') as Nivel, SERVERPROPERTY('edition') AS Edicao"
            Query = SQL.Q(bd, stateCommand, SQL.EmptyParam)
            ' The three server properties are joined with "; ", and each absent one is replaced by
            ' a placeholder text, matching the fallback string used when no row comes back.
            If Query.Rows.Count > 0 Then
                With Query.Rows(0)
                    log.VersaoBD =
                        String.Join("; ",
                            .Try(Of String)("Versao", "Versão desconhecida"),
                            .Try(Of String)("Nivel", "Nível desconhecido"),
                            .Try(Of String)("Edicao", "Edição desconhecida")
                        )
                End With
            Else
                log.VersaoBD = "Versão desconhecida; Nível desconhecido; Edição desconhecida"
            End If

            log.ActualizaValoresCalculados()

            Return log
        End Function

#End Region

        Public Class EndPointObj
#Region "API EndPoints"

            Public Class LogTamanhoBDAPI
                Inherits LogTamanhoBD
                Public Property DBItem As BdItem
            End Class

            Public Property info As List(Of LogTamanhoBDAPI)
            Public Property nif As Integer
#End Region

        End Class
    End Class
End Namespace
