Namespace DALDTOs
    ''' <summary>
    ''' A step of the PAP timetable of a course: phase, activity and deadline.
    ''' </summary>
    Public Class DTOCronogramaPAP

        Public Property PK_CronogramaPAP As Integer
        Public Property Fase As String
        Public Property Actividade As String
        Public Property DataLimite As String
        Public Property FK_Curso As Integer

        Public Sub New(ByVal PK_CronogramaPAP As Integer, ByVal Fase As String, ByVal Actividade As String, ByVal DataLimite As String, ByVal FK_Curso As Integer)
            Me.PK_CronogramaPAP = PK_CronogramaPAP
            Me.Fase = Fase
            Me.Actividade = Actividade
            Me.DataLimite = DataLimite
            Me.FK_Curso = FK_Curso
        End Sub

    End Class
End Namespace
