Namespace DALDTOs
    ''' <summary>
    ''' A subject of a secondary-education course: its curricular matrix line, the subject and its
    ''' full name, and its option group.
    ''' </summary>
    Public Class DTODisciplinasSecundario
        Public Property Pk_MatrizCurricular As Integer
        Public Property Fk_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
    End Class
End Namespace
