Namespace DALDTOsSASE
''' <summary>
''' A student's transport record of a school year, with the enrolment, class and year it belongs to.
''' </summary>
Public Class DTOFichaTransporteAlunoSimplificado
    Public Property FK_Matricula As Integer
    Public Property FK_Turma As Integer
    Public Property Nome_Turma As String
    Public Property FK_Ano As Integer
    Public Property Nome_Aluno As String
End Class
End Namespace
