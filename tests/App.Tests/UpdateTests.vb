''' <summary>
''' Checks one config update step against a throwaway file. WriteConfig writes a minimal
''' configuration whose AfterUpdateVersion setting holds the given version. The step runs on that
''' path, and the file is read back with XDocument. A config at version 0 is expected to gain the
''' LicensesSoap endpoint and binding and to be raised to version 1. A config already at version 1
''' must come back unchanged, byte for byte.
''' </summary>
Public Class UpdateTests

    Private Shared Function WriteConfig(version As Integer) As String
        ' A fresh GUID name in the temp folder gives each test its own file, so tests never read
        ' each other's config.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        ' The empty client and basicHttpBinding elements are the parents the step adds into.
        File.WriteAllText(path,
            "<configuration><appSettings><add key=""AfterUpdateVersion"" value=""" & version & """ /></appSettings>" &
            "<system.serviceModel><client /><bindings><basicHttpBinding /></bindings></system.serviceModel></configuration>")
        Return path
    End Function

    Private Shared Function Setting(doc As XDocument) As String
        ' First throws when no setting has this key, so a step that drops the setting fails the
        ' test.
        Return doc.Descendants("add").First(Function(e) e.@key = "AfterUpdateVersion").@value
    End Function

    <Fact>
    Public Sub Run_AddsLicensesEndpointAndBindingAndRecordsVersion()
        Dim path = WriteConfig(0)
        Dim update As IUpdate = New v01_CreateConfigLicense_EndPoint()

        update.Run(path)

        Dim doc = XDocument.Load(path)
        Dim endpoint = doc.Descendants("client").Elements("endpoint").Single()
        Assert.Equal("LicensesSoap", endpoint.@name)
        Assert.Equal("LicensesSoap", endpoint.@bindingConfiguration)
        Assert.Equal("LicensesSoap", doc.Descendants("basicHttpBinding").Elements("binding").Single().@name)
        Assert.Equal("1", Setting(doc))
    End Sub

    <Fact>
    Public Sub Run_LeavesConfigAtOrAboveItsVersionAlone()
        Dim path = WriteConfig(1)
        Dim before = File.ReadAllText(path)

        Call New v01_CreateConfigLicense_EndPoint().Run(path)

        ' The text is compared whole, so any rewrite of the file counts as a change, even one that
        ' keeps the same XML.
        Assert.Equal(before, File.ReadAllText(path))
    End Sub

End Class
