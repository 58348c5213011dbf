Imports TalroZo.EnsinoBasico

Namespace DALDTOs

''' <summary>
''' The class/subject pairs of a joint-lesson group's details.
''' </summary>
Public Class DTOTurmaGrupoAulasDistintas

        Private ReadOnly _detalhes As List(Of DTOIdentificadoresDetalhadosUnidadeLectiva)

        Public Sub New(detalhes As List(Of DTOIdentificadoresDetalhadosUnidadeLectiva))
            _detalhes = detalhes
        End Sub

        ''' <summary>
        ''' True when the group has details and every one of them is the given class, subject and
        ''' option group (a group made of shifts of that one subject).
        ''' </summary>
        Public Function ComparaTurmaDisciplinaComHaTTuma(turmaDisciplina As ProfessorServiceNovoLayout.TurmaDisciplina) As Boolean
            Return _detalhes.Count > 0 AndAlso _detalhes.All(Function(d) d.PK_Turma = turmaDisciplina.PK_Turma AndAlso
                                                                    d.PK_Disciplina = turmaDisciplina.PK_Disciplina AndAlso
                                                                    d.PK_GrupoOpcaoDisciplinar = turmaDisciplina.PK_GrupoOpcaoDisciplinar)
        End Function

End Class
End Namespace
