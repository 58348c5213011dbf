''' <summary>
''' The listing of a teacher's class in a school year, one line per row of the listing.
''' </summary>
Partial Public Class EB140
    Inherits Telerik.Reporting.Report

    ''' <summary>
    ''' A row of the listing, filled from its columns by name.
    ''' </summary>
    Public Class Formula
    End Class

    Public Sub New(idRelatorio As String)
        InitializeComponent()
        txtIDRelatorio.Value = idRelatorio
    End Sub

    Public Sub SetToReport(formulas As List(Of Formula))
        DataSource = formulas
    End Sub
End Class
