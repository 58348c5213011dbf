Namespace DALDTOs
    ''' <summary>
    ''' A summary of a class director's or course director's meeting.
    ''' </summary>
    Public Class DTOSumarioDTurmaDCurso

        Public Property PK_SumarioDTurmaDCurso As Integer
        Public Property DataSumario As Date
        Public Property Sumario As String
        Public Property FK_Professor As Integer
        Public Property FK_Turma As Integer
        ''' <summary>
        ''' TipoSumario is a free string. Nothing here limits it to a class-director or
        ''' course-director value.
        ''' </summary>
        Public Property TipoSumario As String
        Public Property AnoLectivo As Integer

        ''' <summary>
        ''' All seven values are required and copied unchanged. There is no parameterless
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal PK_SumarioDTurmaDCurso As Integer, ByVal DataSumario As Date, ByVal Sumario As String, ByVal FK_Professor As Integer, ByVal FK_Turma As Integer, ByVal TipoSumario As String, ByVal AnoLectivo As Integer)
            Me.PK_SumarioDTurmaDCurso = PK_SumarioDTurmaDCurso
            Me.DataSumario = DataSumario
            Me.Sumario = Sumario
            Me.FK_Professor = FK_Professor
            Me.FK_Turma = FK_Turma
            Me.TipoSumario = TipoSumario
            Me.AnoLectivo = AnoLectivo
        End Sub

    End Class
End Namespace
