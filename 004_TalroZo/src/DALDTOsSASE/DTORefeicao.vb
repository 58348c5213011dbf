' Records a meal count for one Classe and Escalao pair. DTORefeicoesEscola keeps lists of these
' for ordered and served meals.
Namespace DALDTOsSASE
Public Class DTORefeicao

    Public Property Classe As Integer
    Public Property Escalao As Integer
    Public Property NRefeicoes As Integer

    Public Sub New(ByVal idClasse As Integer, ByVal idEscalao As Integer, ByVal numeroRefeicoes As Integer)
        _Classe = idClasse
        _Escalao = idEscalao
        _NRefeicoes = numeroRefeicoes
    End Sub

End Class
End Namespace
