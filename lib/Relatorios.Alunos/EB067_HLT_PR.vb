Namespace EB067_HLT_PR
    ''' <summary>
    ''' The timetable of a pre-school or first-cycle class.
    ''' </summary>
    Public Class Formula
        Inherits EB067_HLP.Formula
    End Class

    ''' <summary>
    ''' The timetable of a pre-school or first-cycle class.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public ReadOnly Property Tipo As Relatorios.Common.SubHorario.Tipo

        Public Sub New(idRelatorio As String)
            InitializeComponent()
            txtIDRelatorio.Value = idRelatorio
        End Sub

        ''' <param name="tipo">Whether the timetable has Saturday.</param>
        Public Sub SetToReport(tipo As Relatorios.Common.SubHorario.Tipo, formula As Formula)
            _Tipo = tipo
            DataSource = formula
        End Sub
    End Class
End Namespace
