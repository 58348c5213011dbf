Namespace DALDTOs
Partial Public Class DTOParametroCurriculoDisciplinaAvaliacao

    ''' <summary>The subject whose curriculum (matrix) the parameter belongs to; 0 when not read.</summary>
    Public Property Fk_Disciplina As Integer

    ''' <summary>The option group of that matrix; 0 when none.</summary>
    Public Property Fk_GrupoOpcaoDisciplinar As Integer

End Class
End Namespace
