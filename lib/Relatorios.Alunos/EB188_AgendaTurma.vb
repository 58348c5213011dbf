Namespace EB188_AgendaTurma
    ''' <summary>
    ''' A time of a day of a class's agenda and its activities; Colorir marks a time of the
    ''' timetable with an activity.
    ''' </summary>
    Public Class Formula
        Public Property IDRelatorio As String
        Public Property Ano As String
        Public Property Mes As String
        Public Property Data As String
        Public Property Datas As String
        Public Property EntreDatas As String
        Public Property AnoTurma As String
        Public Property Turma As String
        Public Property Tempo As String
        Public Property Atividade As String
        Public Property Colorir As Boolean
    End Class

    ''' <summary>
    ''' The agenda of a class, a month at a time.
    ''' </summary>
    Partial Public Class RelatorioEB188
        Inherits Telerik.Reporting.Report

        ''' <param name="designacoesPortugal">The labels used in Portugal (False in Angola).</param>
        Public Sub New(designacoesPortugal As Boolean)
            InitializeComponent()
            Me.DesignacoesPortugal = designacoesPortugal
        End Sub

        Public ReadOnly Property DesignacoesPortugal As Boolean

        Public Sub SetToReport(formulas As List(Of Formula))
            DataSource = formulas
        End Sub
    End Class
End Namespace
