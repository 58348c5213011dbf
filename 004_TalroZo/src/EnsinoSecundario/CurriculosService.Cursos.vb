Imports InovarDal
Imports SubSonic

Namespace EnsinoSecundario
    Partial Public Class CurriculosService

        ''' <summary>The course of a class, as the basic-education curricula give it.</summary>
        Public Function DaCursoDaTurma(pkTurma As Integer) As DALDTOs.DTOCursoTurma
            Return New EnsinoBasico.CurriculosService().DaCursoDaTurma(pkTurma)
        End Function

        ''' <summary>
        ''' Creates the school's curriculum of an official secondary course (CriaCurriculo's copy of
        ''' its matrix and distribution) and gives each new matrix row the subject type
        ''' (CorrespondenciaTipoDisciplinasSecundario) of the official row it copies. Returns the
        ''' new course's key.
        ''' </summary>
        Public Function CriaCurriculoSecundario(pkCursoOficial As Integer, nomeCurriculo As String, anoLectivo As Integer) As Integer
            Dim cursoOficial As New DALENSINOBASICO.Curso(pkCursoOficial)
            Dim pkNovo = New EnsinoBasico.CurriculosServiceNovoLayout().CriaCurriculo(pkCursoOficial, nomeCurriculo, anoLectivo, "CriaCurriculoSecundario", cursoOficial.Fk_ProfessorDirectorCurso)

            Dim matrizOficial = New DALENSINOBASICO.MatrizCurricularCollection() _
                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, pkCursoOficial).Load()
            Dim matrizNova = New DALENSINOBASICO.MatrizCurricularCollection() _
                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, pkNovo).Load()
            If matrizOficial.Count = 0 Then Return pkNovo

            Dim tipos = New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundarioCollection() _
                .Where(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, Comparison.In,
                       matrizOficial.Select(Function(m) m.Pk_MatrizCurricular).ToList()).Load()

            Dim novos As New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundarioCollection()
            For Each tipo In tipos
                Dim origem = matrizOficial.First(Function(m) m.Pk_MatrizCurricular = tipo.Fk_MatrizCurricular)
                ' CriaCurriculo copies subject, option group and order, which find the copied row.
                Dim copia = matrizNova.FirstOrDefault(Function(m) m.Fk_Disciplina = origem.Fk_Disciplina AndAlso
                                                          m.Fk_GrupoOpcaoDisciplinar = origem.Fk_GrupoOpcaoDisciplinar AndAlso
                                                          m.Ordem = origem.Ordem)
                If copia Is Nothing Then Continue For
                novos.Add(New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario With {
                    .Fk_MatrizCurricular = copia.Pk_MatrizCurricular,
                    .Fk_TipoDisciplina = tipo.Fk_TipoDisciplina})
            Next
            novos.BatchSave()

            Return pkNovo
        End Function

        ''' <summary>
        ''' The school's qualitative marks (type 5) of a teaching level, active or not, in Ordem.
        ''' </summary>
        Public Function DaListaNotasAvaliacaoQualitativa(pkEscola As Integer, pkNivelEnsino As Integer) As DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativaCollection
            Return DALENSINOBASICO.DB.Select($"{DALENSINOBASICO.Tables.TabelaAvaliacaoQuantitativaQualitativa}.*") _
                .From(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                .InnerJoin(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn,
                           DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn) _
                .Where(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(5) _
                .And(DALENSINOBASICO.AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino) _
                .And(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                .OrderAsc(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem) _
                .ExecuteAsCollection(Of DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativaCollection)()
        End Function

    End Class
End Namespace
