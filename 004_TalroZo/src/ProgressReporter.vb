''' <summary>
''' Turns a counter/total pair into a value scaled to MaxProgress and rounded up, then passes it
''' with a message to the OnReportProgress or OnReportError callback; when the callback is
''' unassigned, the report is dropped.
''' </summary>
Public Class ProgressReporter

   Public Property MaxProgress As Integer = 100
   Public Sub ReportProgress(counter As Integer, total As Integer)
      ReportProgress(counter, total, "")
   End Sub
   Public Sub ReportProgress(counter As Integer, total As Integer, message As String)
      ' For example, 1 of 3 with MaxProgress 100 gives 33.33, which rounds up to 34; a total of
      ' zero throws on Decimal division.
      ReportProgress(CInt(Math.Ceiling((CDec(counter) / CDec(total)) * CDec(MaxProgress))), message)
   End Sub
   Public Sub ReportProgress(percet As Integer, message As String)
      If OnReportProgress IsNot Nothing Then OnReportProgress(percet, message)
   End Sub

   Public Sub ReportError(counter As Integer, total As Integer, message As String)
      ReportError(Math.Ceiling((CDec(counter) / CDec(total)) * CDec(MaxProgress)), message)
   End Sub
   Public Sub ReportError(percet As Integer, message As String)
      If OnReportError IsNot Nothing Then OnReportError(percet, message)
   End Sub

   Public OnReportProgress As Action(Of Integer, String)
   Public OnReportError As Action(Of Integer, String)
End Class
