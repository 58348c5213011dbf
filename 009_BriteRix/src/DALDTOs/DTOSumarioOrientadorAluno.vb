Namespace DALDTOs
    ''' <summary>
    ''' A summary of a supervisor's session with a student (FCT or PAP), with its start and end.
    ''' </summary>
    Public Class DTOSumarioOrientadorAluno

        Public Property PK_SumarioOrientadorAluno As Integer
        Public Property DataSumario As Date
        Public Property Hora_Inicio As String
        Public Property Hora_Fim As String
        Public Property Sumario As String
        Public Property _FKTipoSumario As Integer

        Public Sub New(ByVal PK_SumarioOrientadorAluno As Integer, ByVal DataSumario As Date, ByVal Hora_Inicio As String, ByVal Hora_Fim As String, ByVal Sumario As String, ByVal _FKTipoSumario As Integer)
            Me.PK_SumarioOrientadorAluno = PK_SumarioOrientadorAluno
            Me.DataSumario = DataSumario
            Me.Hora_Inicio = Hora_Inicio
            Me.Hora_Fim = Hora_Fim
            Me.Sumario = Sumario
            Me._FKTipoSumario = _FKTipoSumario
        End Sub

        ''' <summary>
        ''' A summary read without its times or type (CEF/ECT supervisors' summaries).
        ''' </summary>
        Public Sub New(ByVal PK_SumarioOrientadorAluno As Integer, ByVal DataSumario As Date, ByVal Sumario As String)
            Me.New(PK_SumarioOrientadorAluno, DataSumario, "", "", Sumario, 0)
        End Sub

    End Class
End Namespace
