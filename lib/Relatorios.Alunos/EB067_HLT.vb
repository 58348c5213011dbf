''' <summary>
''' The timetable of a class of the regular or adult education, with the school's logos for the
''' adult courses.
''' </summary>
Partial Public Class EB067_HLT
    Inherits Telerik.Reporting.Report

    Public ReadOnly Property Tipo As Relatorios.Common.SubHorario.Tipo

    Public Sub New(idRelatorio As String)
        InitializeComponent()
        txtIDRelatorio.Value = idRelatorio
    End Sub

    ''' <param name="tipo">Whether the timetable has Saturday.</param>
    ''' <param name="labelMediadorDiretorTurma">The title of whoever leads the class (class director, or mediator in the adult courses).</param>
    Public Sub SetToReport(tipo As Relatorios.Common.SubHorario.Tipo, formula As EB067_HLP.Formula, labelMediadorDiretorTurma As String,
                           logoEscolaEsquerda As Byte(), logoEscolaCentro As Byte(), logoEscolaDireita As Byte())
        _Tipo = tipo
        txtLabelMediadorDiretorTurma.Value = labelMediadorDiretorTurma
        picLogoEscolaEsquerda.Value = logoEscolaEsquerda
        picLogoEscolaCentro.Value = logoEscolaCentro
        picLogoEscolaDireita.Value = logoEscolaDireita
        DataSource = formula
    End Sub
End Class
