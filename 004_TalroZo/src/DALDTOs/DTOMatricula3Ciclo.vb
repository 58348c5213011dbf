' Holds the student, enrolment, school and enrolment-status ids for one enrolment, plus a Boolean
' Conclui flag.
Namespace DALDTOs
Public Class DTOMatricula3Ciclo

    Public Property Conclui As Boolean
    Public Property IdAluno As Integer
    Public Property IdMatricula As Integer
    Public Property IdEscola As Integer
    Public Property IdSituacaoDaMatricula As Integer

End Class
End Namespace
