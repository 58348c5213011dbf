Namespace EB216
    ''' <summary>
    ''' A teacher's month in a subject: the lessons of each class by day (F marks an absence) with
    ''' the hours, and the teacher's timetable by week.
    ''' </summary>
    Public Class Formula
        Public Property Mes As String
        Public Property NomeProfessor As String
        Public Property NomeAbrvProfessor As String
        Public Property Disciplina As String
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String
        Public Property Dados As List(Of DadosTurma)
        Public Property TotalHoras As String
        Public Property Horario As List(Of SubEB216_Horario.DadosHorario)
        ''' <summary>One line per line of the timetable, for the joint lessons of each.</summary>
        Public Property Tabelas As List(Of String)

        ''' <summary>A class's line: a column per day of the month and the hours.</summary>
        Public Class DadosTurma
            Public Property Turma As String
            Public Property Dia1 As String
            Public Property Dia2 As String
            Public Property Dia3 As String
            Public Property Dia4 As String
            Public Property Dia5 As String
            Public Property Dia6 As String
            Public Property Dia7 As String
            Public Property Dia8 As String
            Public Property Dia9 As String
            Public Property Dia10 As String
            Public Property Dia11 As String
            Public Property Dia12 As String
            Public Property Dia13 As String
            Public Property Dia14 As String
            Public Property Dia15 As String
            Public Property Dia16 As String
            Public Property Dia17 As String
            Public Property Dia18 As String
            Public Property Dia19 As String
            Public Property Dia20 As String
            Public Property Dia21 As String
            Public Property Dia22 As String
            Public Property Dia23 As String
            Public Property Dia24 As String
            Public Property Dia25 As String
            Public Property Dia26 As String
            Public Property Dia27 As String
            Public Property Dia28 As String
            Public Property Dia29 As String
            Public Property Dia30 As String
            Public Property Dia31 As String
            Public Property TotalHoras As String
        End Class
    End Class

    ''' <summary>
    ''' A teacher's month in a subject.
    ''' </summary>
    Partial Public Class RelatorioEB216
        Inherits Telerik.Reporting.Report

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub SetToReport(formula As Formula)
            DataSource = formula
        End Sub
    End Class
End Namespace
