Namespace DAL
    ''' <summary>
    ''' The keys of D_SituacaoMatricula that the services name. The table's rows are 1 X
    ''' (matriculado), 2 AM (anulou a matrícula), 3 TR (transferido), 4 EF (excluído por faltas),
    ''' 5 NF (não frequenta) and 6 MT (mudou de turma), as the gender chart and the update that
    ''' adds MT with key 6 use them.
    ''' </summary>
    Partial Public Class SituacaoMatricula
        Public Enum Estado
            AnoMatriculado = 1
            AnularMatricula = 2
            Transferido = 3
            Excluido = 4
        End Enum

        ''' <summary>
        ''' The situations that end a line: annulled, transferred, moved to another class and, as
        ''' the closest row to a concluded line, excluded for absences.
        ''' </summary>
        Public Const Anulado As Integer = Estado.AnularMatricula
        Public Const Anulada As Integer = Estado.AnularMatricula
        Public Const Transferido As Integer = Estado.Transferido
        Public Const Concluido As Integer = Estado.Excluido
        Public Const Saiu As Integer = 6
        ''' <summary>
        ''' A line that stays enrolled but is no longer attended (NF).
        ''' </summary>
        Public Const Inativo As Integer = 5
    End Class
End Namespace
