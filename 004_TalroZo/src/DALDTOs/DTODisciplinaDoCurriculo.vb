Namespace DALDTOs

    ''' <summary>
    ''' A subject of a course's matrix (M_MatrizCurricular) with its name and whether it is active.
    ''' </summary>
    Public Class DTODisciplinaDoCurriculo
        Public Property PK_MatrizCurricular As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property NomeDisciplina As String
        Public Property Activo As Boolean
    End Class

End Namespace
