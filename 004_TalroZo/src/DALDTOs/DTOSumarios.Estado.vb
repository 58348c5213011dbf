Namespace DALDTOs
    Partial Public Class DTOSumarios
        ''' <summary>The summary's state, a value of Vocacional.SumarioService.SUMARIOS_ESTADO; 0 while none is set.</summary>
        Public Property Estado As Integer

        ''' <summary>
        ''' As the main constructor, with whether the summary is an implied group (EUmGrupoSubEntendido) given before the
        ''' joint-lesson key (the one Boolean the 23-argument callers add there).
        ''' </summary>
        Public Sub New(pkProfessorSumario As Integer, fkProfessor As Integer, dataSumario As Date, fkTurma As Integer, fkDisciplina As Integer,
                       descricaoSumario As String, dataGravacao As Date, fkOfertaTurno As Integer, materiaDaDisciplina As Boolean,
                       fkProfessorQueFoiSubstituido As Integer, fkDisciplinaQueFoiSubstituida As Integer, fkOfertaTurnoDiscSubstituida As Integer,
                       eUmGrupoSubEntendido As Boolean, sumarioAulasConjuntas As String, horaInicio As String, horaTermo As String,
                       nturno As Integer, fkMatrizModuloVocacional As Integer, numModulo As Integer, numeroSumarioAoModulo As Integer,
                       numeroTemposDoModulo As Double, ssSincrona As Integer, fk_HorarioAlunosDisciplinaProfessor As Integer)
            Me.New(pkProfessorSumario, fkProfessor, dataSumario, fkTurma, fkDisciplina, descricaoSumario, dataGravacao, fkOfertaTurno, materiaDaDisciplina,
                   fkProfessorQueFoiSubstituido, fkDisciplinaQueFoiSubstituida, fkOfertaTurnoDiscSubstituida, sumarioAulasConjuntas, horaInicio, horaTermo,
                   nturno, fkMatrizModuloVocacional, numModulo, numeroSumarioAoModulo, numeroTemposDoModulo, ssSincrona, fk_HorarioAlunosDisciplinaProfessor)
            Me.EUmGrupoSubEntendido = eUmGrupoSubEntendido
        End Sub
    End Class
End Namespace
