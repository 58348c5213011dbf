Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Gizmox.WebGUI.Forms

''' <summary>
''' Opens one screen by name in a window: Screens.exe &lt;screen&gt; [arguments of that screen].
''' Each screen is one Case of OpenScreen, which builds it from its arguments.
''' </summary>
Module Program

    ''' <summary>
    ''' With no arguments it prints usage and returns 1; an unknown screen name also returns 1. An
    ''' ArgumentException while building the screen returns 2; ParseEvent throws one for a bad
    ''' event, and so does Enum.Parse for a bad name.
    ''' </summary>
    Function Main(args As String()) As Integer
        If args.Length = 0 Then
            Console.WriteLine("usage: Screens.exe <screen> [arguments]")
            Console.WriteLine("  ScheduleManager ""Mon 09:00-10:00 Maths"" ...   a week planner with these events")
            Console.WriteLine("  VisualizarDestaqueLogin footer.json                 the login footer of a LoginFooter in JSON")
            Console.WriteLine("  JLegenda ""message"" [None|Short|Long]                 a popup message that closes on click or by itself")
            Console.WriteLine("  Menu [AppItem]                                         the addresses of the apps that may call this one (from the store)")
            Return 1
        End If

        Dim screen As UserControl
        Try
            screen = OpenScreen(args(0), args.Skip(1).ToArray())
        Catch ex As ArgumentException
            Console.WriteLine(ex.Message)
            Return 2
        End Try
        If screen Is Nothing Then
            Console.WriteLine("unknown screen: " & args(0))
            Return 1
        End If

        ' Run blocks until the window closes, so 0 is returned only afterwards.
        Dim host As New Form With {.Text = args(0), .ClientSize = New Drawing.Size(1000, 600)}
        screen.Dock = DockStyle.Fill
        host.Controls.Add(screen)
        System.Windows.Forms.Application.Run(host)
        Return 0
    End Function

    Private Function OpenScreen(name As String, args As String()) As UserControl
        Select Case name
            Case "ScheduleManager"
                Return OpenScheduleManager(args)
            Case "VisualizarDestaqueLogin"
                ' Registered before FromJson, so Color values in the JSON are read through
                ' ColorTranslator.FromHtml, for example "#FF0000" or "Red".
                ServiceStack.Text.JsConfig(Of Drawing.Color).DeSerializeFn = AddressOf Drawing.ColorTranslator.FromHtml
                Dim login As New Destaques.VisualizarDestaqueLogin
                login.PopulateForm(ServiceStack.StringExtensions.FromJson(Of Destaques.MenuDestaquesVM.LoginFooter)(IO.File.ReadAllText(args(0))))
                Return login
            Case "JLegenda"
                ' The legend itself is not hosted. An empty control is returned instead, and the
                ' legend is shown when that control loads. The Time name is parsed
                ' case-sensitively and defaults to None.
                Dim legenda As New Destaques.JLegenda, behind As New UserControl
                legenda.SetMessage(args(0), [Enum].Parse(GetType(Destaques.JLegenda.Time), If(args.Length > 1, args(1), "None")))
                AddHandler behind.Load, Sub() legenda.Show()
                Return behind
            Case "Menu"
                Dim menu As New galnevex.endpoint.Menu
                ' Errors from Populate are only printed, and the menu is still returned, so the
                ' window opens either way.
                Try : menu.Populate([Enum].Parse(GetType(MilaLia.Core.Shared.AppItem), If(args.Length > 0, args(0), "MilaLia")), "") : Catch ex As Exception : Console.WriteLine(ex.GetBaseException().Message) : End Try
                Return menu
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' The current week, with one event per argument "Day HH:mm-HH:mm Subject" (Day: Mon ... Sat).
    ''' The school year runs from 1 September to 31 July around today.
    ''' </summary>
    Private Function OpenScheduleManager(args As String()) As UserControl
        ' Every argument is parsed before the planner is built, so one bad event aborts with an
        ' ArgumentException.
        Dim events = args.Select(AddressOf ParseEvent).ToList()
        Dim planner As New MilaLia.Gizmox.ScheduleManager()
        ' The year starts on 1 September of this year from September onward, otherwise of the
        ' previous year. In month 3 of year Y, it runs from 1 September of Y-1 to 31 July of Y,
        ' which is the start plus 11 months minus one day.
        Dim yearStart As New Date(If(Today.Month >= 9, Today.Year, Today.Year - 1), 9, 1)
        planner.SetDataInicial(yearStart)
        planner.SetDataFinal(yearStart.AddMonths(11).AddDays(-1))
        planner.SetTurma("Turma exemplo")

        ' Clears the planner and re-adds every event for the week of the given day. Each event is
        ' offset from the Monday the planner reports back, by its Day index. The same routine
        ' serves as the week-changed handler and fills the first week before loading.
        Dim showWeek As Action(Of Date) =
            Sub(day As Date)
                planner.SetMonday(day)
                planner.CleanEvents()
                Dim monday = planner.GetMonday()
                Console.WriteLine("week of " & monday.ToString("dd-MM-yyyy"))
                For Each e In events
                    Dim start = monday.AddDays(e.Day).Add(e.Start)
                    planner.AddEvent(e.Subject, start, monday.AddDays(e.Day).Add(e.End), e)
                    ' hh\:mm is a TimeSpan format, with the colon escaped, printing the end time's
                    ' hours and minutes.
                    Console.WriteLine("  " & start.ToString("ddd dd-MM HH:mm", CultureInfo.InvariantCulture) & "-" & e.End.ToString("hh\:mm") & " " & e.Subject)
                Next
            End Sub
        planner.SetHandlerWeekChanged(showWeek)
        planner.SetHandlerToEventClick(Sub(ev) Console.WriteLine("clicked: " & ev.Subject))
        planner.SetHandlerToEventDoubleClick(Sub(ev) Console.WriteLine("opened: " & ev.Subject))
        planner.SetHandlerToAddButton(Sub(d) Console.WriteLine("add on: " & d.ToString("dd-MM-yyyy")))
        planner.SetHandlerToMenuClickDetails(Sub(ev) Console.WriteLine("details: " & ev.Subject))
        planner.SetHandlerToMenuClickEdit(Sub(ev) Console.WriteLine("edit: " & ev.Subject))
        planner.SetHandlerToMenuClickDelete(Sub(ev) Console.WriteLine("delete: " & ev.Subject))
        showWeek(Today)
        AddHandler planner.Load, Sub() planner.GoToWorkStartHour()
        Return planner
    End Function

    ''' <summary>
    ''' Day indexes Days, from 0 for Mon to 5 for Sat. The whole event is passed as AddEvent's last
    ''' argument.
    ''' </summary>
    Private Class PlannedEvent
        Public Day As Integer
        Public Start As TimeSpan
        Public [End] As TimeSpan
        Public Subject As String
    End Class

    ''' <summary>
    ''' The position in this array is the Day index. Sunday is not accepted, and matching is
    ''' case-sensitive, so "mon" fails.
    ''' </summary>
    Private ReadOnly Days As String() = {"Mon", "Tue", "Wed", "Thu", "Fri", "Sat"}

    Private Function ParseEvent(text As String) As PlannedEvent
        ' For example, "Tue 9:30-10:15 Maths" gives Day 1, Start 09:30, End 10:15 and Subject
        ' "Maths". A day name outside Days, or text that does not match, throws.
        Dim m = Regex.Match(text, "^(\w{3})\s+(\d{1,2}:\d{2})-(\d{1,2}:\d{2})\s+(.+)$")
        Dim day = If(m.Success, Array.IndexOf(Days, m.Groups(1).Value), -1)
        If day < 0 Then Throw New ArgumentException("not an event (""Mon 09:00-10:00 Maths""): " & text)
        Return New PlannedEvent With {
            .Day = day,
            .Start = TimeSpan.Parse(m.Groups(2).Value, CultureInfo.InvariantCulture),
            .End = TimeSpan.Parse(m.Groups(3).Value, CultureInfo.InvariantCulture),
            .Subject = m.Groups(4).Value}
    End Function
End Module
