Imports InovarDal

Namespace SASE
    Partial Public Class CandidaturasService

        ''' <summary>
        ''' Whether the school year opens its cycle: it has the lowest OrdemNoNivel of the years of its
        ''' level (NomeAnoEscolar.Fk_NivelEnsino). False for an unknown year.
        ''' </summary>
        Private Function CheckAnoInicialCicloEnsino(IDAno As Integer) As Boolean
            Dim ano As New DALIDENT.NomeAnoEscolar(IDAno)
            If ano.IsNew Then Return False
            Dim anosDoNivel = New DALIDENT.NomeAnoEscolarCollection().Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, ano.Fk_NivelEnsino).Load()
            Return ano.OrdemNoNivel = anosDoNivel.Min(Function(x) x.OrdemNoNivel)
        End Function

        ''' <summary>
        ''' Whether the school year closes its cycle: it has the highest OrdemNoNivel of the years of its
        ''' level (NomeAnoEscolar.Fk_NivelEnsino). False for an unknown year.
        ''' </summary>
        Private Function CheckAnoFinalCicloEnsino(IDAno As Integer) As Boolean
            Dim ano As New DALIDENT.NomeAnoEscolar(IDAno)
            If ano.IsNew Then Return False
            Dim anosDoNivel = New DALIDENT.NomeAnoEscolarCollection().Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, ano.Fk_NivelEnsino).Load()
            Return ano.OrdemNoNivel = anosDoNivel.Max(Function(x) x.OrdemNoNivel)
        End Function

        ''' <summary>
        ''' The tier chosen by hand, when it is of the level of the school year (NomeAnoEscolar.Fk_NivelEnsino);
        ''' otherwise the tier of the same school, abbreviation and school year of that level
        ''' (EscaloesService.DaIdEscalaoPeloTipo_Nivel). An unknown tier or year keeps the tier given.
        ''' </summary>
        Private Function CheckIDEscalaoManualNivelEnsinoCorreto(IDEscalao As Integer, IDAno As Integer, AnoLectivo As Integer) As Integer
            Dim escalao As New DALSASE.Escalo(IDEscalao)
            Dim ano As New DALIDENT.NomeAnoEscolar(IDAno)
            If escalao.IsNew OrElse ano.IsNew OrElse escalao.Fk_NivelEnsino = ano.Fk_NivelEnsino Then Return IDEscalao
            Return New EscaloesService().DaIdEscalaoPeloTipo_Nivel(escalao.Fk_Escola, AnoLectivo, escalao.Abreviatura, ano.Fk_NivelEnsino)
        End Function

        ''' <summary>
        ''' Whether the vocational student repeats the school year of the class: he was enrolled the
        ''' year before in a class of the same school year (Turma.Fk_Ano). MatriculasRep, the year's
        ''' enrolments that the caller read, is not needed for it.
        ''' </summary>
        Private Function VerificaAlunoRepetenteProfissional(IDAluno As Integer, IDTurma As Integer, AnoLectivo As Integer, MatriculasRep As List(Of String)) As Boolean
            Dim turma As New BriteRix.DAL.Turma(IDTurma)
            If turma.IsNew Then Return False
            Return BriteRix.DAL.DB.Select(BriteRix.DAL.Matricula.Columns.Pk_Matricula).From(BriteRix.DAL.Matricula.Schema) _
                .InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn, BriteRix.DAL.Matricula.Pk_MatriculaColumn) _
                .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn) _
                .Where(BriteRix.DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                .And(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo - 1) _
                .And(BriteRix.DAL.Turma.Columns.Fk_Ano).IsEqualTo(turma.Fk_Ano) _
                .ExecuteDataSet().Tables(0).Rows.Count > 0
        End Function

    End Class
End Namespace
