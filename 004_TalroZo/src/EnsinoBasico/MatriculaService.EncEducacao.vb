Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>
        ''' The data of one guardian (the list overload with one key), or Nothing when there is none.
        ''' </summary>
        Public Function DaDadosEncarregadoEducacao(ByVal pkEncEdu As Integer) As TalroZo.DALDTOs.DTOEncEducacao
            Return DaDadosEncarregadoEducacao(New List(Of Integer) From {pkEncEdu}).FirstOrDefault()
        End Function

    End Class
End Namespace
