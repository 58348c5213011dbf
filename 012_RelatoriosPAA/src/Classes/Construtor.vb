Namespace Classes
    ''' <summary>
    ''' The class whose plan a report is printed for (the class-plan footer shows it).
    ''' </summary>
    Public Class Construtor
        Public Property AnoLetivo As String
        Public Property NomeDaTurma As String
    End Class
End Namespace
