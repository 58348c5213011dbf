' Links an F_Inscricao, D_Disciplina and D_Momento to one D_Avaliacao value through reference
' keys, under an auto-incremented Id.
Imports ServiceStack.DataAnnotations

Namespace BELVONO

Public Class F_Avaliacao
    <AutoIncrement>
    <PrimaryKey>
    Public Property Id As Integer

    <References(GetType(F_Inscricao))>
    Public Property IdInscricao As Integer

    <References(GetType(D_Disciplina))>
    Public Property IdDisciplina As Integer

    <References(GetType(D_Momento))>
    Public Property IdMomento As Integer

    <References(GetType(D_Avaliacao))>
    Public Property IdAvaliacao As Integer

End Class

End Namespace
