''' <summary>
''' The list of the students' vaccines in a school year, with the lines of EB200.
''' </summary>
Partial Public Class EB201
    Inherits Telerik.Reporting.Report

    Public Class Info
        Public Property AnoLetivo As String
        Public Property IdRelatorio As String
    End Class

    Public Sub New(info As Info, formulas As List(Of EB200.Formula))
        InitializeComponent()
        txtAnoLetivo.Value = info.AnoLetivo
        txtIdRelatorio.Value = info.IdRelatorio
        DataSource = formulas
    End Sub
End Class
