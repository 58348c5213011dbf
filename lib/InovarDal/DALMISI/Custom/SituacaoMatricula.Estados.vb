Namespace DALMISI
''' <summary>
''' The enrolment situations (D_SituacaoMatricula keys of the school's database) that the reports
''' compare a situation id with.
''' </summary>
Partial Public Class SituacaoMatricula
    Public Enum SituacaoMatriculaEnum
        TRANSFERIDO = 3
        ' Kept back for absences (EF).
        Retido = 4
    End Enum

    ' The situations EB079I compares with, valued as its compiled neighbour EB079's literals
    ' (11 dropped before the period's end; {1, 6, 4} printed without a note, 4 dated against the next period).
    Public Const AdmitidoNoAno As Integer = 11
    Public Const AlteradoPosterioremente As Integer = 1
    Public Const Anulada As Integer = 6
    Public Const Trancada As Integer = 4
End Class
End Namespace
