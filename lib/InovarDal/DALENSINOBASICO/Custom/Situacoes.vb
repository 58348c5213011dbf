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
    End Enum

End Module
End Namespace
