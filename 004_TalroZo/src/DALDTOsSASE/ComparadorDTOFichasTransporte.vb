' Orders DTOFichaTransporteAlunoSimplificado items by Nome_Aluno. Equal names give 0, an empty
' name sorts first, and other names use the VB string operators, so Option Compare decides how
' case is handled.
Namespace DALDTOsSASE
Public Class ComparadorDTOFichasTransporte
    Implements IComparer(Of DTOFichaTransporteAlunoSimplificado)
    Public Function Compare(ByVal x As DTOFichaTransporteAlunoSimplificado, ByVal y As DTOFichaTransporteAlunoSimplificado) As Integer Implements IComparer(Of DTOFichaTransporteAlunoSimplificado).Compare


        If x.Nome_Aluno = y.Nome_Aluno Then
            Return 0
        ElseIf x.Nome_Aluno = "" Then
            Return -1
        ElseIf y.Nome_Aluno = "" Then
            Return 1
        Else

            If x.Nome_Aluno > y.Nome_Aluno Then
                Return 1
            ElseIf x.Nome_Aluno < y.Nome_Aluno Then
                Return -1
            Else
                Return 0
            End If
        End If

    End Function
End Class
End Namespace
