Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class TurmaService

        ''' <summary>
        ''' The class's subjects (DaListaDisciplinasTurma) as secondary subjects, with their type,
        ''' those whose curricular distribution is for the year given (all of them when none is).
        ''' </summary>
        Public Function DaListaDisciplinasTurmaSecundario(pkTurma As Integer, fkAno As Integer) As List(Of DTODisciplinasTurmaSecundario)
            Dim lista = DaListaDisciplinasTurma(pkTurma, False)
            Dim matrizesDoAno = DB.Select(DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " Fk_MatrizCurricular").From(DistribuicaoCurricular.Schema).
                InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma).
                And(DistribuicaoCurricular.Fk_AnoColumn).IsEqualTo(fkAno).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r.Try("Fk_MatrizCurricular", 0)).ToList()
            If matrizesDoAno.Count > 0 Then lista = lista.Where(Function(d) matrizesDoAno.Contains(d.FK_MatrizCurricular)).ToList()
            Return lista.Select(Function(d) New DTODisciplinasTurmaSecundario(d.PK_Disciplina, d.FK_OfertaCurricular, d.FK_MatrizCurricular, d.FK_DistribuicaoCurricular,
                                                                             d.FK_GrupoOpcaoDisciplinar, d.Disciplina, d.Abreviatura, d.Ordem, d.Professor, d.Turno,
                                                                             d.TurnoInicial, d.CargaHorariaSemanal, d.Aulas_Apoio, d.IDTipo, False)).ToList()
        End Function

        ''' <summary>
        ''' The subjects of the course (by its internal code; the school's own matrix where it has one)
        ''' for the year, as a new class of it would take them: not yet offered, with their type.
        ''' </summary>
        Public Function DaListaDisciplinasNovaTurmaSecundario(codigoInternoCurso As Integer, idAno As Integer, idEscola As Integer) As List(Of DTODisciplinasTurmaSecundario)
            Dim dt = DB.Select(MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " Pk_MatrizCurricular",
                               MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                               MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                               MatrizCurricular.OrdemColumn.QualifiedName & " Ordem",
                               DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " Pk_DistribuicaoCurricular",
                               Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso",
                               Disciplina.NomeReduzidoColumn.QualifiedName & " NomeReduzido",
                               Curso.Fk_EscolaColumn.QualifiedName & " Fk_Escola",
                               CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " Fk_TipoDisciplina").
                From(MatrizCurricular.Schema).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(Curso.Codigo_InternoColumn).IsEqualTo(codigoInternoCurso).
                And(DistribuicaoCurricular.Fk_AnoColumn).IsEqualTo(idAno).
                OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName).
                ExecuteDataSet().Tables(0)
            Dim linhas = dt.Rows.Cast(Of DataRow)().ToList()
            If linhas.Any(Function(r) r.Try("Fk_Escola", 0) = idEscola) Then linhas = linhas.Where(Function(r) r.Try("Fk_Escola", 0) = idEscola).ToList()
            Return linhas.GroupBy(Function(r) r.Try("Pk_MatrizCurricular", 0)).Select(Function(g) g.First()).
                Select(Function(r) New DTODisciplinasTurmaSecundario(r.Try("Fk_Disciplina", 0), 0, r.Try("Pk_MatrizCurricular", 0), r.Try("Pk_DistribuicaoCurricular", 0),
                                                                     r.Try("Fk_GrupoOpcaoDisciplinar", 0), r.Try("NomeExtenso", ""), r.Try("NomeReduzido", ""), r.Try("Ordem", 0),
                                                                     "", 1, 1, 0, False, r.Try("Fk_TipoDisciplina", 0), False)).ToList()
        End Function

        ''' <summary>
        ''' The enrolments of the class (Item1) and their students (Item2) whose active secondary
        ''' record says they pass the class's year (Transita10Ano, 11Ano or 12Ano for the 10th, 11th
        ''' and 12th year classes, keys 14 to 16).
        ''' </summary>
        Public Function DaMatriculasTransitantesPelaHabilitacaoDaTurma(pkTurma As Integer) As List(Of Tuple(Of Integer, Integer))
            Dim turma As New Turma(pkTurma)
            Dim matriculas = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, pkTurma).Load().ToList()
            If matriculas.Count = 0 Then Return New List(Of Tuple(Of Integer, Integer))
            Dim habs = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).
                Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).In(matriculas.Select(Function(m) m.Fk_Aluno).Distinct().ToList()).
                And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).
                ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)().ToList()
            Dim transita = Function(h As DALIDENT.HabilitacoesSecundario) As Boolean
                               Select Case turma.Fk_Ano
                                   Case 14 : Return h.Transita10Ano
                                   Case 15 : Return h.Transita11Ano
                                   Case 16 : Return h.Transita12Ano
                               End Select
                               Return False
                           End Function
            Return matriculas.Where(Function(m) habs.Any(Function(h) h.Fk_Aluno = m.Fk_Aluno AndAlso transita(h))).
                Select(Function(m) Tuple.Create(m.Pk_Matricula, m.Fk_Aluno)).ToList()
        End Function

        ''' <summary>How many students of each class pass its year by their secondary record, by class.</summary>
        Public Function DaNumeroAlunosTransitantesPelaHabilitacaoEmTurmas(turmas As IEnumerable(Of Turma)) As Dictionary(Of Integer, Integer)
            Dim res As New Dictionary(Of Integer, Integer)
            For Each t In turmas
                res(t.Pk_Turma) = DaMatriculasTransitantesPelaHabilitacaoDaTurma(t.Pk_Turma).Select(Function(x) x.Item2).Distinct().Count()
            Next
            Return res
        End Function

    End Class
End Namespace
