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
End Class
End Namespace
