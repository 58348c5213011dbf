Namespace EnsinoBasico
    ''' <summary>
    ''' A class's lesson summary as SumariosService.ListarSumariosDeFinsSemana lists it, with the
    ''' names of its subject, teacher and class.
    ''' </summary>
    Public Class SumarioFimSemana
        Public Property Id_Sumario As Integer
        Public Property Data As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property Sumario As String
        Public Property Id_Disciplina As Integer
        Public Property Disciplina As String
        Public Property Id_Professor As Integer
        Public Property Professor As String
        Public Property Id_Turma As Integer
        Public Property Turma As String
    End Class
End Namespace
