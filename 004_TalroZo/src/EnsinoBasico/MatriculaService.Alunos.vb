Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>The student's latest enrolment (the one of the latest school year); 0 when there is none.</summary>
        Public Function GetPKMatricula(pkAluno As Integer) As Integer
            Return DB.Select("TOP 1 " & Matricula.Pk_MatriculaColumn.QualifiedName) _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                .OrderDesc(Turma.AnoLectivoColumn.QualifiedName, Matricula.Pk_MatriculaColumn.QualifiedName) _
                .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>The student's enrolment in that school year; 0 when there is none.</summary>
        Public Function GetPKMatricula(pkAluno As Integer, anoLectivo As Integer) As Integer
            Return DaIDMatriculaPeloAnoLectivo(pkAluno, anoLectivo)
        End Function

        ''' <summary>Whether the enrolment passes the year: one of its lines is marked TransitaAno.</summary>
        Public Function VerificaAlunoTransitouPelaMatricula(pkMatricula As Integer) As Boolean
            Return VerificaTransitaParaVariosAlunos({pkMatricula})(pkMatricula)
        End Function

        ''' <summary>For each enrolment given, whether it passes the year (see above); every key given is in the result.</summary>
        Public Function VerificaTransitaParaVariosAlunos(pksMatricula As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)
            Dim result = pksMatricula.Distinct.ToDictionary(Function(pk) pk, Function(pk) False)
            If result.Count = 0 Then Return result
            Using dt = DB.Select(LinhaMatricula.Columns.Fk_Matricula) _
                    .From(LinhaMatricula.Schema) _
                    .Where(LinhaMatricula.Columns.Fk_Matricula).In(result.Keys.ToList) _
                    .And(LinhaMatricula.Columns.TransitaAno).IsEqualTo(True) _
                    .ExecuteDataSet().Tables(0)
                For Each pk In dt.Distinct(Of Integer)(LinhaMatricula.Columns.Fk_Matricula)
                    result(pk) = True
                Next
            End Using
            Return result
        End Function

        ''' <summary>The student's enrolment in the class; 0 when there is none.</summary>
        Public Function DaIDMatriculaAluno(pkAluno As Integer, pkTurma As Integer) As Integer
            Return DB.Select(Matricula.Columns.Pk_Matricula).From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                .And(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .ExecuteDataSet.Tables(0).FirstCell(0)
        End Function

        ''' <summary>The student of the enrolment; 0 when there is no such enrolment.</summary>
        Public Function GetIDAlunoPelaMatricula(pkMatricula As Integer) As Integer
            Return New Matricula(pkMatricula).Fk_Aluno
        End Function

        ''' <summary>The enrolment's line in the subject of that option group; 0 when it has none.</summary>
        Public Function DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(pkMatricula As Integer, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer) As Integer
            Return DB.Select(New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy)) _
                .From(LinhaMatricula.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkGrupoOpcaoDisciplinar) _
                .ExecuteDataSet.Tables(0).FirstCell(0)
        End Function

        ''' <summary>The curricular matrix of the subject the enrolment has a line in; 0 when it has none.</summary>
        Public Function DaIDMatrizCurricularPelaMatricula(pkMatricula As Integer, pkDisciplina As Integer) As Integer
            Return DB.Select(New Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "IDMatriz", AggregateFunction.GroupBy)) _
                .From(LinhaMatricula.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                .ExecuteDataSet.Tables(0).FirstCell(0)
        End Function

        ''' <summary>The enrolment the line belongs to; 0 when there is no such line.</summary>
        Public Function DaIDMatriculaAlunoPelaLinhaMatricula(pkLinhaMatricula As Integer) As Integer
            Return New LinhaMatricula(pkLinhaMatricula).Fk_Matricula
        End Function

        ''' <summary>The class of the enrolment; 0 when there is no such enrolment.</summary>
        Public Function Get_PKTurma(pkMatricula As Integer) As Integer
            Return New Matricula(pkMatricula).Fk_Turma
        End Function

        ''' <summary>The subject and option group of the enrolment line (through its shift's plan row); (0, 0) when it has none.</summary>
        Public Function DaIDDisciplinaEIDGrupoOpcaoDisciplinarDaLinhaMatricula(pkLinhaMatricula As Integer) As Tuple(Of Integer, Integer)
            Using dt = DB.Select(MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                 MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar") _
                    .From(LinhaMatricula.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(pkLinhaMatricula) _
                    .ExecuteDataSet().Tables(0)
                If dt.Rows.Count = 0 Then Return Tuple.Create(0, 0)
                Return Tuple.Create(dt.Rows(0).Try("Fk_Disciplina", 0), dt.Rows(0).Try("Fk_GrupoOpcaoDisciplinar", 0))
            End Using
        End Function

    End Class
End Namespace
