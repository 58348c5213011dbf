''' <summary>
''' Adds a SOAP client endpoint and a matching basicHttpBinding, both named LicensesSoap, to the
''' system.serviceModel section of an XML config file as update step 1. Run first compares the
''' version stored through VersionHelper with its own Version. It inserts the endpoint under client
''' and the binding under bindings/basicHttpBinding only when no such endpoint exists. It then saves
''' the file and records version 1 through SaveVersion. Both target sections must already exist in
''' the file.
''' </summary>
Public Class v01_CreateConfigLicense_EndPoint
    Implements IUpdate

    Public Sub Run(path As String) Implements IUpdate.Run
        ' Runs only when the stored version is below 1; for example, a stored 0 applies the
        ' change, while a stored 1 or a missing entry (read as 9) does nothing.
        If GetVersion(path) < Version() Then
            Dim xDoc As XDocument = XDocument.Load(path)

            Dim x = xDoc.Descendants(XName.Get("system.serviceModel")).Elements(XName.Get("client")).Descendants()
            Dim xClientExists = (From el In x Where el.@name = "LicensesSoap").FirstOrDefault()
            ' When an endpoint named LicensesSoap is already present, nothing is written, not even
            ' the new version.
            If Nothing Is xClientExists Then
                ' CLIENT ENDPOINT
                Dim element = New XElement("endpoint")
                element.Add(New XAttribute("address", "http://updates.example/licenses/licenses.asmx"))
                element.Add(New XAttribute("binding", "basicHttpBinding"))
                element.Add(New XAttribute("bindingConfiguration", "LicensesSoap"))
                element.Add(New XAttribute("contract", "GalmelioLicensesWS.LicensesSoap"))
                element.Add(New XAttribute("name", "LicensesSoap"))

                ' Constructing from an existing XElement makes a deep copy, so the variable
                ' element can be reused for the binding below.
                Dim xEndPoint = New XElement(element)
                ' First throws if system.serviceModel has no client element.
                Dim xClient = xDoc.Descendants(XName.Get("system.serviceModel")).Elements(XName.Get("client")).First()
                xClient.Add(xEndPoint)

                'BINDING
                element = New XElement("binding")
                ' This name must equal the endpoint's bindingConfiguration so the endpoint picks
                ' up these settings.
                element.Add(New XAttribute("name", "LicensesSoap"))
                element.Add(New XAttribute("closeTimeout", "00:01:00"))
                element.Add(New XAttribute("openTimeout", "00:01:00"))
                element.Add(New XAttribute("receiveTimeout", "00:10:00"))
                element.Add(New XAttribute("sendTimeout", "00:01:00"))
                element.Add(New XAttribute("allowCookies", "false"))
                element.Add(New XAttribute("bypassProxyOnLocal", "false"))
                element.Add(New XAttribute("hostNameComparisonMode", "StrongWildcard"))
                element.Add(New XAttribute("maxBufferSize", "65536"))
                element.Add(New XAttribute("maxBufferPoolSize", "524288"))
                element.Add(New XAttribute("maxReceivedMessageSize", "65536"))
                element.Add(New XAttribute("messageEncoding", "Text"))
                element.Add(New XAttribute("textEncoding", "utf-8"))
                element.Add(New XAttribute("transferMode", "Buffered"))
                element.Add(New XAttribute("useDefaultWebProxy", "true"))

                Dim el1 = New XElement("readerQuotas")
                el1.Add(New XAttribute("maxDepth", "32"))
                el1.Add(New XAttribute("maxStringContentLength", "8192"))
                el1.Add(New XAttribute("maxArrayLength", "16384"))
                el1.Add(New XAttribute("maxBytesPerRead", "4096"))
                el1.Add(New XAttribute("maxNameTableCharCount", "16384"))
                element.Add(el1)

                Dim el2 = New XElement("security")
                el2.Add(New XAttribute("mode", "None"))

                Dim el3 = New XElement("transport")
                el3.Add(New XAttribute("clientCredentialType", "None"))
                el3.Add(New XAttribute("proxyCredentialType", "None"))
                el3.Add(New XAttribute("realm", ""))

                el2.Add(el3)

                el3 = New XElement("message")
                el3.Add(New XAttribute("clientCredentialType", "UserName"))
                el3.Add(New XAttribute("algorithmSuite", "Default"))

                el2.Add(el3)
                element.Add(el2)

                Dim xBind = New XElement(element)

                ' First throws unless bindings already contains a basicHttpBinding element.
                Dim xBindings = xDoc.Descendants(XName.Get("system.serviceModel")).Elements(XName.Get("bindings")).Elements("basicHttpBinding").First()
                xBindings.Add(xBind)

                ' The document must be saved before SaveVersion, because SaveVersion reloads the
                ' file from disk; saving afterwards would overwrite the stored version.
                xDoc.Save(path)
                SaveVersion(path, Version())
            End If
        End If
    End Sub

    Public Function Version() As Integer Implements IUpdate.Version
        Return 1
    End Function

End Class
