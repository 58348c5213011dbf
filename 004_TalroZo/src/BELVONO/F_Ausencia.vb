' One row per F_Inscricao, D_Disciplina and D_Momento reference, holding three integer absence
' counters (FaltasInjustificadas, FaltasJustificadas, FaltasDisciplinares) under an
' auto-incremented Id.
Imports ServiceStack.DataAnnotations

Namespace BELVONO

Public Class F_Ausencia

    <AutoIncrement> <PrimaryKey>
    Public Property Id As Integer

    <References(GetType(F_Inscricao))>
    Public Property IdInscricao As Integer

    <References(GetType(D_Disciplina))>
    Public Property IdDisciplina As Integer

    <References(GetType(D_Momento))>
    Public Property IdMomento As Integer

    Public Property FaltasInjustificadas As Integer

    Public Property FaltasJustificadas As Integer

    Public Property FaltasDisciplinares As Integer
End Class

End Namespace
