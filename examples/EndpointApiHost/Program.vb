' Hosts the 006 Nancy modules (LigacoesAutoAPI) through the Nancy stand-in's self-host.
' Usage: EndpointApiHost.exe http://localhost:8080/
Module Program
    Function Main(args As String()) As Integer
        If args.Length < 1 Then
            Console.WriteLine("Usage: EndpointApiHost <base address, e.g. http://localhost:8080/>")
            Return 1
        End If
        Using host As New Nancy.Hosting.Self.NancyHost(New Uri(args(0)))
            host.Start()
            Console.WriteLine("Listening on " & args(0) & " (api/ligacoesautoapi/...). Press Enter to stop.")
            ' Without a console (stdin closed) it runs until the process is ended.
            If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
        Return 0
    End Function
End Module
