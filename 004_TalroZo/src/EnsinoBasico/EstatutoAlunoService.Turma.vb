Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class EstatutoAlunoService

        ''' <summary>
        ''' The recovered absences of the enrolment in the subject, the hours counted at the lesson
        ''' length of the enrolment's class.
        ''' </summary>
        Public Function DaTotalFaltasRecuperadasByMatricula(pkMatricula As Integer, pkMatrizCurricular As Integer) As TotalFaltasRecuperadas
            Return DaTotalFaltasRecuperadasByMatricula(pkMatricula, pkMatrizCurricular, MinutosTempoLectivoDaMatricula(pkMatricula))
        End Function

        ''' <summary>
        ''' The recovered absences in the subject matrix of the enrolment pkMatricula or, porAluno (the course-wide
        ''' count of CEF and vocational classes), of every enrolment of the student pkAluno; the hours counted at the
        ''' lesson length of pkMatricula's class.
        ''' </summary>
        Public Function DaTotalFaltasRecuperadas(porAluno As Boolean, pkAluno As Integer, pkMatrizCurricular As Integer, pkMatricula As Integer) As TotalFaltasRecuperadas
            Dim minutos = MinutosTempoLectivoDaMatricula(pkMatricula)
            If Not porAluno Then Return DaTotalFaltasRecuperadasByMatricula(pkMatricula, pkMatrizCurricular, minutos)
            Dim matriculas = DB.Select(Matricula.Columns.Pk_Matricula).From(Matricula.Schema).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                             .ExecuteDataSet().Tables(0).Distinct(Matricula.Columns.Pk_Matricula).ToList()
            If matriculas.Count = 0 Then Return New TotalFaltasRecuperadas With {.IdMatrizCurricular = pkMatrizCurricular}
            Dim medidas As DataTable = DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera, EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera).
                From(EstatutoAlunoMedidasCorrectiva.Schema).
                Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).In(matriculas).
                And(EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).
                ExecuteDataSet().Tables(0)
            Dim provas As DataTable = DB.Select(EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera, EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera).
                From(EstatutoAlunoProvasRecuperacao.Schema).
                Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).In(matriculas).
                And(EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).
                ExecuteDataSet().Tables(0)
            Dim totais = SomaRecuperadas({medidas, provas}, minutos)
            totais.IdMatrizCurricular = pkMatrizCurricular
            Return totais
        End Function

        Private Shared Function MinutosTempoLectivoDaMatricula(pkMatricula As Integer) As Integer
            Return New TurmaService().DaMinutosCadaTempoLectivo(New Matricula(pkMatricula).Fk_Turma)
        End Function

    End Class
End Namespace
