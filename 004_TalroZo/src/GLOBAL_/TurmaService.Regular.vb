Namespace GLOBAL_
    Partial Public Class TurmaService

        ''' <summary>
        ''' Creates a regular class of the course's year in the school year: the class row (its
        ''' designation the grade given, its director idProfessorDT, 0 for none) and the offers
        ''' of the course's subjects of that year, one shift each (as the basic-education class
        ''' service copies a course's matrix into a class). Returns the new class's id.
        ''' </summary>
        Public Shared Function CriarTurmaRegular(idEscola As Integer, idEscolaAgrupamento As Integer, anoLetivo As Integer, idCurso As Integer, idAno As Integer,
                                                 idNivelEnsino As Integer, grau As String, idProfessorDT As Integer, user As String, ip As String) As ValidationResult(Of Integer)
            Dim turma As New InovarDal.DALENSINOBASICO.Turma With {
                .Fk_Escola = If(idEscolaAgrupamento <> 0, idEscolaAgrupamento, idEscola),
                .Fk_Ano = idAno,
                .AnoLectivo = anoLetivo,
                .Designacao = If(grau, ""),
                .Fk_ProfessorDirectorTurma = idProfessorDT,
                .DTDiaSemanaAtende = 0,
                .HoraInicioDTAtende = "",
                .HoraTermoDTAtende = "",
                .MigrouTurmaParaNovoAno = False,
                .Fk_ProfessorSecretario = 0}
            turma.Save(BriteRix.DAL.UtilService.BuildBy(user, ip, 50))
            If turma.Pk_Turma = 0 Then Return ValidationResult(Of Integer).NotValidResult("Não foi possível criar a turma.", 0)
            Call New EnsinoBasico.TurmaService().CopiarMatrizCurricularDumCursoParaTurma(idCurso, turma.Pk_Turma)
            Return ValidationResult(Of Integer).ValidResult(turma.Pk_Turma)
        End Function

        ''' <summary>The students of a regular class, as the basic-education class service lists them.</summary>
        Public Function DaListaAlunosTurma(idTurma As Integer) As List(Of DALDTOs.DTOAlunosTurma)
            Return New EnsinoBasico.TurmaService().DaListaAlunosTurma(idTurma)
        End Function

    End Class
End Namespace
