Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>
        ''' The enrolment with its class (keys, class name, year, school, level, situation and place in the class);
        ''' Nothing when there is no such enrolment.
        ''' </summary>
        Public Function DaMatriculaETurmaPelaMatricula(pkMatricula As Integer) As DTOMatriculaTurma
            Dim mat As New Matricula(pkMatricula)
            If mat.IsNew Then Return Nothing
            Dim turma As New Turma(mat.Fk_Turma)
            Return New DTOMatriculaTurma With {.Pk_Matricula = mat.Pk_Matricula, .Pk_Turma = mat.Fk_Turma,
                                               .TurmaDesignacao = turma.Designacao, .Fk_Ano = turma.Fk_Ano,
                                               .Fk_Escola = turma.Fk_Escola, .Fk_Nivel = mat.Fk_Nivel,
                                               .Fk_SituacaoDaMatricula = mat.Fk_SituacaoDaMatricula,
                                               .NumeroOrdem = mat.NumeroOrdemTurma}
        End Function

        ''' <summary>
        ''' The student's enrolment of the school year: the first by situation (an unset situation last), then the
        ''' latest; with ignoraCursoLivre, enrolments in free courses are passed over. Nothing when none is left.
        ''' </summary>
        Public Function DaMatriculaETurma(pkAluno As Integer, anoLectivo As Integer, ignoraCursoLivre As Boolean) As DTOMatriculaTurma
            Dim matriculas As IEnumerable(Of DTOMatriculaTurma) = DaMatriculasETurmasDoAluno(pkAluno, anoLectivo)
            If ignoraCursoLivre Then matriculas = matriculas.Where(Function(x) Not CursoLivreService.IsCursoLivreByIdNivelEnsino(x.Fk_NivelEnsino))
            Return matriculas.OrderBy(Function(x) If(x.Fk_SituacaoDaMatricula = 0, Integer.MaxValue, x.Fk_SituacaoDaMatricula)) _
                             .ThenByDescending(Function(x) x.Pk_Matricula) _
                             .FirstOrDefault()
        End Function

    End Class
End Namespace
