Namespace DALDTOs
    ''' <summary>
    ''' A subject (or module) of a class's timetable, with its shift and curriculum line; the base of
    ''' DTOHorarioDisciplinasModulos, which fills it field by field.
    ''' </summary>
    Public Class DTOHorarioDisciplina
        Public Property Activa As Boolean
        Public Property FK_Turma As Integer
        Public Property FK_Disciplina As Integer
        Public Property NomeReduzido As String
        Public Property NomeExtenso As String
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property Numero As Integer
        Public Property Pk_OfertaTurno As Integer
        Public Property Pk_MatrizCurricular As Integer
        Public Property Sigla As String
    End Class
End Namespace
