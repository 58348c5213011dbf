Imports InovarDal

Namespace EnsinoBasico.Impressao
    ''' <summary>
    ''' The attendance of a pre-school or 1st-cycle class over a span of days: per pupil the days of
    ''' presence (the class's summary days less the pupil's absence days, never below 0, as
    ''' DTOPDAFaltasAluno.AulasAssistidas counts them), justified and unjustified absence days
    ''' (disciplinary ones count as unjustified), and the class totals of the last listing in
    ''' TotaisPresencas (Tpresencas, T_FJ, T_FI).
    ''' </summary>
    Public Class EB158

        Public Property TotaisPresencas As New Dictionary(Of String, Integer)

        ''' <summary>
        ''' The whole month mes of the class's school year (September to December in its first
        ''' calendar year, the other months in the next).
        ''' </summary>
        Public Function Listar(idTurma As Integer, mes As Integer) As DataTable
            Dim ano As Integer = New DALENSINOBASICO.Turma(idTurma).AnoLectivo
            If mes < 9 Then ano += 1
            Dim inicio As New Date(ano, mes, 1)
            Return ListarEntreDatas(idTurma, inicio, inicio.AddMonths(1).AddDays(-1))
        End Function

        ''' <summary>
        ''' One row per enrolment of the class (Numero, NumProc, Nome, Presencas, FaltasJustificadas,
        ''' FaltasInjustificadas) between the two dates, both included.
        ''' </summary>
        Public Function ListarEntreDatas(idTurma As Integer, dataInicio As Date, dataTermo As Date) As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("Numero", GetType(Integer))
            dt.Columns.Add("NumProc", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Presencas", GetType(Integer))
            dt.Columns.Add("FaltasJustificadas", GetType(Integer))
            dt.Columns.Add("FaltasInjustificadas", GetType(Integer))
            TotaisPresencas = New Dictionary(Of String, Integer) From {{"Tpresencas", 0}, {"T_FJ", 0}, {"T_FI", 0}}

            Dim matriculas = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                       DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma) _
                .From(DALENSINOBASICO.Matricula.Schema).Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .ExecuteDataSet().Tables(0)
            Dim idents = UtilService.DaIdentAlunos(matriculas.Rows.Cast(Of DataRow).Select(Function(r) r.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)).ToList())
            Dim diasAulas As Integer = New PDAsService().DaNumeroDiasSumariosPrePriCiclo(idTurma, dataInicio, dataTermo)
            Dim faltasService As New FaltasServiceNovoLayout

            For Each r As DataRow In matriculas.Rows
                Dim aluno = UtilService.DaIdentAluno(idents, r.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0))
                Dim faltas = faltasService.DaNumeroDiasFaltasPrePriCiclo(r.Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0), dataInicio, dataTermo, True)
                Dim fj As Integer = faltas.Select("Fk_TipoFalta = " & CInt(TipoFaltaEnum.FJ)).Sum(Function(x) x.Try("Faltas", 0))
                Dim fi As Integer = faltas.Select("Fk_TipoFalta = " & CInt(TipoFaltaEnum.FI)).Sum(Function(x) x.Try("Faltas", 0))
                Dim presencas As Integer = Math.Max(0, diasAulas - fj - fi)
                dt.Rows.Add(r.Try(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0), aluno.NumeroProcesso, aluno.Nome, presencas, fj, fi)
                TotaisPresencas("Tpresencas") += presencas
                TotaisPresencas("T_FJ") += fj
                TotaisPresencas("T_FI") += fi
            Next
            Return dt
        End Function

    End Class
End Namespace
