''' <summary>
''' Reads and writes a version number kept in an XML config file as the appSettings entry keyed
''' AfterUpdateVersion, so update steps can check it before changing the file and record it
''' afterwards.
''' </summary>
Module VersionHelper
    Public Sub SaveVersion(configPath As String, version As Integer)
        Dim xDoc As XDocument = XDocument.Load(configPath)
        Dim xSettingsQ = xDoc.Descendants(XName.Get("appSettings")).Descendants()
        Dim xSettings As XElement = (From el In xSettingsQ Where el.@key = "AfterUpdateVersion").FirstOrDefault()
        If Nothing Is xSettings Then
            ' Last throws when appSettings has no descendants, so at least one entry must already
            ' exist before the new one can be added.
            Dim lastElem As XElement = xSettingsQ.Last()
            lastElem.AddAfterSelf(New XElement("add", New XAttribute("key", "AfterUpdateVersion"), New XAttribute("value", "9")))
            ' The query is lazy, so evaluating it again walks the changed tree and finds the
            ' element just inserted.
            xSettings = (From el In xSettingsQ Where el.@key = "AfterUpdateVersion").FirstOrDefault()
        End If
        xSettings.@value = CStr(version)
        xDoc.Save(configPath)
    End Sub

    Public Function GetVersion(configPath As String) As Integer
        Dim xDoc As XDocument = XDocument.Load(configPath)
        Dim xSettingsQ = xDoc.Descendants(XName.Get("appSettings")).Descendants()
        Dim xSettings As XElement = (From el In xSettingsQ Where el.@key = "AfterUpdateVersion").FirstOrDefault()
        If Nothing Is xSettings Then
            ' A missing entry reads as 9, which is not below 1, so step v01 skips its change on
            ' such a file.
            Return 9
        End If
        Return CInt(xSettings.@value)
    End Function

End Module
