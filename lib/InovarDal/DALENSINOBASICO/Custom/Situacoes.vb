Namespace DALENSINOBASICO
''' <summary>
''' Values of FK_SituacaoMatricula (D_SituacaoMatricula keys) that callers compare against. They sit in a module so that
''' a bare SituacaoMatricula in a file that also imports DALMISI means DALMISI's record (a type declared directly in an
''' imported namespace is found before one nested in a module).
''' </summary>
Public Module Situacoes

    Public Enum SituacoesMatricula
        Anulada = 2
        Transferido = 3
        ' Printed as "EF" (excluded for absences).
        EncarregadoEducao = 4
    End Enum

    Public Enum SituacaoMatricula
        Matriculado = 1
        Tranferido = 3
        ' Kept in the class for another year (printed without a note, like Matriculado).
        Permanencias = 6
        ' Moved to another class (the situation dated when the move is saved).
        MudouTurma = 7
        ' A line the student no longer attends (the queries leave out lines in situation 5).
        Invalida = 5
        ' The names the semester reports use, valued as their compiled neighbours' literals:
        ' 1 and 6 the regular enrolments ("1- Confirmada e 6- Transferida", TurmaServiceNovoLayout.Niveis; EB013_ComFaltasTotais' 1 or 6),
        ' 4 the EF/RF retention and 2 the annulled line (Artistico's MELMETOR), 11 the class change that drops
        ' the student from the period's sheet (EB079/EB031_ComFaltasTotais), 3 TR as D_Situacao.
        Ativo = 1
        Confirmada = 1
        Anulada = 2
        Transferido = 3
        RetidoFaltas = 4
        TransferidoParaOPrivado = 4
        Sucesso = 6
        Transferida = 6
        MudancaTurma = 11
    End Enum

End Module
End Namespace
