Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DTOConsultas
Imports DALPROF = BriteRix.DAL

Namespace Semestres.Consulta
    ''' <summary>
    ''' A vocational student's subjects in a class with their final grade (the enrolment line's
    ''' ClassificacaoFinal), in the order of the class's offers.
    ''' </summary>
    Public Class NotaFinalDaDisciplinaLoader

        ''' <summary>
        ''' Joins from the enrolment line up to the enrolment, which filters by student, and to the
        ''' shift offer and curricular offer, which filter by class and give the order. It then goes
        ''' through the curricular distribution and matrix to the subject and its name. Each
        ''' enrolment line of the student in an offer of the class yields one row. No row is merged
        ''' or dropped here.
        ''' </summary>
        Public Function LoadFrom(idAluno As Integer, idTurma As Integer, CodigoEscolaMISI As String) As List(Of DTONotaFinalDaDisciplina)
            ' CodigoEscolaMISI names the school of the MISI exports; the class already fixes the school, so it filters nothing here.
            Dim dt As DataTable = DALPROF.DB.Select(DALPROF.LinhaMatricula.Columns.Pk_LinhaMatricula, DALPROF.LinhaMatricula.Columns.ClassificacaoFinal,
                                                    DALPROF.OfertaCurricular.Columns.Pk_OfertaCurricular, DALPROF.MatrizCurricular.Columns.Fk_Disciplina,
                                                    DALPROF.Disciplina.Columns.NomeExtenso) _
                .From(DALPROF.LinhaMatricula.Schema) _
                .InnerJoin(DALPROF.Matricula.Pk_MatriculaColumn, DALPROF.LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(DALPROF.OfertaTurno.Pk_OfertaTurnoColumn, DALPROF.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn, DALPROF.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALPROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALPROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(DALPROF.MatrizCurricular.Pk_MatrizCurricularColumn, DALPROF.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(DALPROF.Disciplina.Pk_DisciplinaColumn, DALPROF.MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(DALPROF.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(DALPROF.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .OrderAsc(DALPROF.OfertaCurricular.OrdemColumn.QualifiedName) _
                .ExecuteDataSet().Tables(0)

            ' A null ClassificacaoFinal becomes 0, so an ungraded subject carries the same
            ' NotaFinalDisciplina as a grade of 0. idDisciplina comes from the matrix's
            ' Fk_Disciplina, and Pk_OfertaCurricular identifies the offer the line belongs to.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New DTONotaFinalDaDisciplina With {
                .idDisciplina = r.Try(Of Integer)(DALPROF.MatrizCurricular.Columns.Fk_Disciplina, 0),
                .NomeDisciplina = r.Try(Of String)(DALPROF.Disciplina.Columns.NomeExtenso, ""),
                .NotaFinalDisciplina = r.Try(Of Double)(DALPROF.LinhaMatricula.Columns.ClassificacaoFinal, 0),
                .PK_LinhaMatricula = r.Try(Of Integer)(DALPROF.LinhaMatricula.Columns.Pk_LinhaMatricula, 0),
                .Pk_OfertaCurricular = r.Try(Of Integer)(DALPROF.OfertaCurricular.Columns.Pk_OfertaCurricular, 0)}).ToList()
        End Function

    End Class
End Namespace
