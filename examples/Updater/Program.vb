' The updater: runs the IUpdate steps of the App assembly, in the order of their version, on the
' config file given on the command line.
Module Program
    Function Main(args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: Updater <path of the config file>")
            Return 2
        End If
        Dim updates = GetType(IUpdate).Assembly.GetTypes().
            Where(Function(t) GetType(IUpdate).IsAssignableFrom(t) AndAlso t.IsClass AndAlso Not t.IsAbstract).
            Select(Function(t) CType(Activator.CreateInstance(t), IUpdate)).
            OrderBy(Function(u) u.Version())
        For Each update In updates
            Dim before = IO.File.ReadAllText(args(0))
            update.Run(args(0))
            Dim changed = before <> IO.File.ReadAllText(args(0))
            Console.WriteLine("{0} (version {1}): {2}", update.GetType().Name, update.Version(), If(changed, "applied", "nothing to do"))
        Next
        Return 0
    End Function
End Module
