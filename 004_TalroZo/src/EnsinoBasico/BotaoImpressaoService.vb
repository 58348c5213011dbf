' Reads and saves the per-menu visibility of report print buttons and each button's certification
' text, keeping the certification text in a process-wide cache. Visibility is queried fresh on
' every call and saved in one batch that reuses the keys of matching rows. A certification update
' goes to the database by button name and then to the cache. The shared cache loads once, on first
' read or write, from rows with non-empty certification, and afterwards changes only through
' Cache_Set_ButtonCertified.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.StringExt
Imports System.Collections.Concurrent

Namespace EnsinoBasico


Public Class BotaoImpressaoService

#Region "Cache"

    ''' <summary>
    ''' Stays Nothing until Cache_Init builds it; keyed by the button's full name and shared by
    ''' every instance.
    ''' </summary>
    Private Shared _cache As ConcurrentDictionary(Of String, String)
    Private Shared lockObj As New Object()

#End Region

#Region "GET's"

    Public Function Get_ListOfButtons(codMenu As Integer) As Dictionary(Of String, Boolean)

        ' DISTINCT spans both columns, so a button with rows of differing Visivel comes back
        ' twice.
        Using dt As DataTable = DB.Select("DISTINCT " + BotoesImpressaoVisivei.Columns.ReportButton + " ReportButton",
                                     BotoesImpressaoVisivei.Columns.Visivel + " Visivel") _
                                .From(BotoesImpressaoVisivei.Schema) _
                                .Where(BotoesImpressaoVisivei.Columns.Cod_Controlo).IsEqualTo(codMenu) _
                                .ExecuteDataSet().Tables(0)
            Dim d As New Dictionary(Of String, Boolean)
            For Each dr As DataRow In dt.Rows
                ' Assigning by indexer lets a repeated button's later row win; a missing or null
                ' Visivel reads as False.
                d(dr.Try("ReportButton")) = dr.Try(Of Boolean)("Visivel", False)
            Next
            Return d
        End Using

    End Function

#End Region

#Region "Update/Add"

    Public Sub Save_ButtonsVisibility(buttons As List(Of DTOBotaImpressaoVisibilidade), user As String, ip As String)

        Dim botoesDim As New BotoesImpressaoVisiveiCollection
        ' The two IN lists filter independently, so for buttons (A,1) and (B,2) a stored row (A,2)
        ' is also fetched; the lookup below keeps only exact name-and-menu pairs.
        Dim remoteBotoes As BotoesImpressaoVisiveiCollection = _
                                 DB.Select().
                                 From(BotoesImpressaoVisivei.Schema).
                                 Where(BotoesImpressaoVisivei.Columns.ReportButton).In(buttons.Select(Function(x) x.FullName)).And(BotoesImpressaoVisivei.Columns.Cod_Controlo).In(buttons.Select(Function(x) x.Cod_Menu)).
                                 ExecuteAsCollection(Of BotoesImpressaoVisiveiCollection)

        For Each btn In buttons

            Dim thisBtn = btn.FullName
            Dim thisBtnMenu = btn.Cod_Menu
            ' Stays 0 when no fetched row matches both name and menu.
            Dim pkThisBTN = 0

            Dim remoteBtnRes = remoteBotoes.Where(Function(x) x.ReportButton = thisBtn AndAlso x.Cod_Controlo = thisBtnMenu)

            If remoteBtnRes.Count > 0 Then
                pkThisBTN = remoteBtnRes(0).Pk_BotoesImpressaoVisiveis
            End If

            Dim b As New BotoesImpressaoVisivei(pkThisBTN)
            b.Cod_Controlo = thisBtnMenu
            b.ReportButton = thisBtn
            b.Visivel = btn.Visivel

            botoesDim.Add(b)
        Next

        ' Every row in the batch gets the same audit value built from user and ip.
        botoesDim.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    Public Sub Save_ButtonCertifiedDescription(button As String, certified As String, user As String, ip As String)
        Dim d As New Dictionary(Of String, String)
        d(button) = certified
        Save_ButtonCertifiedDescription(d, user, ip)
    End Sub

    Public Sub Save_ButtonCertifiedDescription(button As Dictionary(Of String, String), user As String, ip As String)

        For Each entry In button

            ' The WHERE filters on button name only, so rows for that name under every menu get
            ' the new text; ModifiedOn takes the database server's clock.
            SQL.X(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                  "UPDATE " & Tables.BotoesImpressaoVisivei &
                  " SET " & BotoesImpressaoVisivei.Columns.Certificacao & " = @pCert ," &
                  BotoesImpressaoVisivei.Columns.ModifiedBy & " = @pModifiedBy, " &
                  BotoesImpressaoVisivei.Columns.ModifiedOn & " = GETDATE()" &
                  " WHERE " & BotoesImpressaoVisivei.Columns.ReportButton & " = @pBtn " _
                  , Parameter("pCert", entry.Value),
                  {Parameter("pModifiedBy", UtilService.BuildBySubSonic(user, ip, 50)), Parameter("pBtn", entry.Key)})


            'Update Cache
            Cache_Set_ButtonCertified(entry.Key, entry.Value)
        Next
    End Sub

#End Region

#Region "Cache"

    Public Function Get_ButtonCertified(fullName As String) As String
        Return Cache_Get_ButtonCertified(fullName)
    End Function

    Public Function Get_ButtonCertified(application As String, btnName As String) As String
        ' Joins with a dot, so application "App" and button "Print" look up "App.Print".
        Return Get_ButtonCertified("{0}.{1}".FormatWith(application, btnName))
    End Function

    Private Shared Function Get_AllButtonCertified() As DataTable
        ' Blank certifications are left out here; Cache_Init also skips whitespace-only names and
        ' texts.
        Return DB.Select("Distinct " & BotoesImpressaoVisivei.Columns.Certificacao,
                    BotoesImpressaoVisivei.Columns.ReportButton) _
            .From(BotoesImpressaoVisivei.Schema) _
            .Where(BotoesImpressaoVisivei.Columns.Certificacao).IsNotEqualTo("") _
            .ExecuteDataSet.Tables(0)
    End Function

    Private Shared Sub Cache_Init()

        ' Double-checked locking: the lock is taken only while the cache is unbuilt, and the
        ' dictionary is published only after it is fully filled, so readers never see a partial
        ' cache.
        If _cache IsNot Nothing Then Return
        SyncLock (lockObj)
            If _cache IsNot Nothing Then Return
            Dim newCache As New ConcurrentDictionary(Of String, String)
            For Each dr As DataRow In Get_AllButtonCertified().Rows

                Dim btnName As String = dr.Try(BotoesImpressaoVisivei.Columns.ReportButton, "")
                Dim btnCert As String = dr.Try(BotoesImpressaoVisivei.Columns.Certificacao, "")
                If String.IsNullOrWhiteSpace(btnName) OrElse
                   String.IsNullOrWhiteSpace(btnCert) Then
                    Continue For
                End If
                ' TryAdd keeps the first text met when one button name has several distinct
                ' certifications.
                newCache.TryAdd(btnName, btnCert)
            Next
            _cache = newCache
        End SyncLock
    End Sub

    Public Shared Function Cache_Get_ButtonCertified(btnName As String) As String
        Cache_Init()
        Dim value As String = ""
        ' Unknown buttons read as an empty string, never Nothing.
        If Not _cache.TryGetValue(btnName, value) Then value = ""
        Return value
    End Function

    Public Shared Function Cache_Set_ButtonCertified(btnName As String, cert As String) As Boolean
        Cache_Init()
        ' Inserts or overwrites, so the cache matches the text just written to the database.
        _cache.AddOrUpdate(btnName, cert, Function(key, value) cert)
    End Function

#End Region

End Class


End Namespace
