Imports InovarDal.DALENSINOBASICO
Imports SubSonic

Namespace EnsinoBasico
    ''' <summary>
    ''' Absences recovered under the student statute in the regular (non-vocational) courses: the
    ''' corrective measures and recovery tests of an enrolment in one subject.
    ''' </summary>
    Partial Public Class EstatutoAlunoService

        ''' <summary>Unjustified absences recovered by the enrolment in the subject.</summary>
        Public Function DaTotalFaltasRecuperaInjustificadas(pkMatricula As Integer, pkMatrizCurricular As Integer, minutosTempoLectivo As Integer) As Integer
            Return DaTotalFaltasRecuperadasByMatricula(pkMatricula, pkMatrizCurricular, minutosTempoLectivo).TotalFI
        End Function

        ''' <summary>Justified absences recovered by the enrolment in the subject.</summary>
        Public Function DaTotalFaltasRecuperaJustificadas(pkMatricula As Integer, pkMatrizCurricular As Integer, minutosTempoLectivo As Integer) As Integer
            Return DaTotalFaltasRecuperadasByMatricula(pkMatricula, pkMatrizCurricular, minutosTempoLectivo).TotalFJ
        End Function

        ''' <summary>
        ''' Sums the recovered absences of the measures and of the tests together; each recovered
        ''' absence counts one lesson of minutosTempoLectivo minutes in the hour totals.
        ''' </summary>
        Public Function DaTotalFaltasRecuperadasByMatricula(pkMatricula As Integer, pkMatrizCurricular As Integer, minutosTempoLectivo As Integer) As TotalFaltasRecuperadas
            Dim medidas As DataTable = DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera, EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera).
                From(EstatutoAlunoMedidasCorrectiva.Schema).
                Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).
                ExecuteDataSet().Tables(0)
            Dim provas As DataTable = DB.Select(EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera, EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera).
                From(EstatutoAlunoProvasRecuperacao.Schema).
                Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular).
                ExecuteDataSet().Tables(0)

            Dim totais As TotalFaltasRecuperadas = SomaRecuperadas({medidas, provas}, minutosTempoLectivo)
            totais.IdMatricula = pkMatricula
            totais.IdMatrizCurricular = pkMatrizCurricular
            Return totais
        End Function

        ''' <summary>
        ''' Adds up the FaltasInJustificadasRecupera (FI) and FaltasJustificadasRecupera (FJ) columns
        ''' of the rows; NULL counts add nothing.
        ''' </summary>
        Public Shared Function SomaRecuperadas(tabelas As IEnumerable(Of DataTable), minutosTempoLectivo As Integer) As TotalFaltasRecuperadas
            Dim totalFI As Integer = 0
            Dim totalFJ As Integer = 0
            For Each dt As DataTable In tabelas
                For Each row As DataRow In dt.Rows
                    If row("FaltasInJustificadasRecupera") IsNot DBNull.Value Then totalFI += CInt(row("FaltasInJustificadasRecupera"))
                    If row("FaltasJustificadasRecupera") IsNot DBNull.Value Then totalFJ += CInt(row("FaltasJustificadasRecupera"))
                Next
            Next
            Return New TotalFaltasRecuperadas With {.TotalFI = totalFI,
                                                    .TotalFJ = totalFJ,
                                                    .TotalHorasFI = TimeSpan.FromMinutes(totalFI * minutosTempoLectivo),
                                                    .TotalHorasFJ = TimeSpan.FromMinutes(totalFJ * minutosTempoLectivo)}
        End Function

    End Class
End Namespace
