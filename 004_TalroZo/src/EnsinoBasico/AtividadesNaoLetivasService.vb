Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    ''' <summary>
    ''' The non-teaching activities (cargos) given to teachers.
    ''' </summary>
    Partial Public Class AtividadesNaoLetivasService

        ''' <summary>
        ''' The activity that a teacher's activity assignment (PK_ProfessorActividadeNaoLectiva)
        ''' belongs to; 0 when the assignment does not exist.
        ''' </summary>
        Public Shared Function GetIdAtividadeNaoLetiva(idProfessorAtividadeNaoLetiva As Integer) As Integer
            Dim atividadeProfessor As New ProfessorActividadesNaoLectiva(idProfessorAtividadeNaoLetiva)
            If atividadeProfessor.IsNew Then Return 0
            Return atividadeProfessor.Fk_ActividadeNaoLectiva
        End Function

    End Class
End Namespace
