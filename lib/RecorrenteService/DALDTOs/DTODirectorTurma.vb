Namespace DALDTOs
    ''' <summary>
    ''' A class director with the weekday and hours of the director's attendance to parents.
    ''' </summary>
    Public Class DTODirectorTurma
        Public Property Nome As String
        Public Property DiaAtendimentoTexto As String
        Public Property HoraAtendimento As String

        Public Sub New(ByVal NomeDT As String, ByVal DiaSemanaTexto As String, ByVal HoraTexto As String)
            Nome = NomeDT
            DiaAtendimentoTexto = DiaSemanaTexto
            HoraAtendimento = HoraTexto
        End Sub
    End Class
End Namespace
