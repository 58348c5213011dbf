Namespace EnsinoBasico
    ''' <summary>
    ''' When a lesson summary took place and which teachers signed it (SumariosService
    ''' .ListarProfessoresQueAssinaramOsSumarios), with its punctuality type (0 when none).
    ''' </summary>
    Public Class SumarioQuandoAssinado
        Public Property Dia As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property PK_Disciplina As Integer
        Public Property PK_Turma As Integer
        Public Property Turno As Integer
        Public Property Professores As List(Of Integer)
        Public Property FKTipoPontualidade As Integer
    End Class
End Namespace
