Namespace DALDTOs

    ''' <summary>
    ''' Which of a class's six term dates fall outside the matching term of the school year.
    ''' </summary>
    Public Class DTOErrosDatasAnoLetivo
        Public Property Turma As String
        Public Property Inicio1PErrada As Boolean
        Public Property Fim1PErrada As Boolean
        Public Property Inicio2PErrada As Boolean
        Public Property Fim2PErrada As Boolean
        Public Property Inicio3PErrada As Boolean
        Public Property Fim3PErrada As Boolean

        Public Function HasProblems() As Boolean
            Return Inicio1PErrada OrElse Fim1PErrada OrElse Inicio2PErrada OrElse Fim2PErrada OrElse Inicio3PErrada OrElse Fim3PErrada
        End Function
    End Class

End Namespace
