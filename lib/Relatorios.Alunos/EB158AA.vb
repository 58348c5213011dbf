Namespace EB158AA
    ''' <summary>
    ''' The attendance of a class in a month (or a slice of a period): one line per pupil, the
    ''' class totals and the class director.
    ''' </summary>
    Public Class Formula
        Public Property Mes_Ano As String
        Public Property Turma As String
        Public Property Professor As String
        Public Property LinhasPresenca As List(Of Dados)
        Public Property Tpresenca As String
        Public Property T_FJ As String
        Public Property T_FI As String

        ''' <summary>
        ''' A pupil's attendance, filled from the attendance listing by column name.
        ''' </summary>
        Public Class Dados
            Public Property Numero As String
            Public Property NumProc As String
            Public Property Nome As String
            Public Property Presencas As String
            Public Property FaltasJustificadas As String
            Public Property FaltasInjustificadas As String
        End Class
    End Class

    ''' <summary>
    ''' The attendance map of a class.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New(idRelatorio As String)
            InitializeComponent()
            txtIDRelatorio.Value = idRelatorio
        End Sub

        Public Sub SetToReport(formula As Formula)
            DataSource = formula
        End Sub
    End Class
End Namespace
