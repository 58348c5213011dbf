' A migration step reports its Version, and because Run takes the list ByRef it may replace the
' caller's list, not just edit it.
Namespace AcessoMenusAlunos

    Friend Interface IMigrateAccess
        Sub Run(ByRef data As List(Of ConfiguracaoDeAcesso))
        Function Version() As Integer
    End Interface

End Namespace
