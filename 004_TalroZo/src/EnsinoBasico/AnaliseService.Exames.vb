' Turns the period grades and exam results of one school year (idAno), in one session
' (anoLectivo), into rounded percentages for charts. Both methods first load the period grades for
' the requested subject or subjects with one joined query from class down to grade line. They then
' load the exam records of the students found and pass them to ExamesService.GetScoreToDT, which
' yields a NotaExame column. Grade and exam rows are counted per grade value with DataTable.Select
' and divided by their bucket totals.
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico
    Partial Public Class AnaliseService
        ''' <summary>
        ''' Returns four lists: key 0 for the exam and keys 1 to 3 for the periods. Each holds seven
        ''' percentages: lowest bucket (0 or 1 for periods, 1 for the exam), grades 2, 3, 4 and 5,
        ''' then the combined low share and the combined positive share. Each period list is
        ''' computed only from that period's grades, so the denominators can differ between periods.
        ''' </summary>
        Public Function DaDadosParaGraficoExamesDeAno(ByVal idAno As Int32, idDisciplina As Int32, anoLectivo As Int32) As Dictionary(Of Integer, List(Of Double))
            Dim util As New GLOBAL_.UtilService


            ' The joins produce one row for each grade line of the subject, so the counts below
            ' are counts of rows rather than of distinct students.
            Dim s As String = "SELECT " & InovarDal.DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & ", "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & " Nota1P, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & " Nota2P, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & " Nota3P, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva & " Nota1PPositiva, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva & " Nota2PPositiva, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva & " Nota3PPositiva, "
            s &= InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & ""
            s &= " FROM " & InovarDal.DALENSINOBASICO.Tables.Turma & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.Matricula & " ON " & InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.LinhaMatricula & " ON " & InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.OfertaTurno & " ON " & InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & InovarDal.DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.OfertaCurricular & " ON " & InovarDal.DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.MatrizCurricular & " ON " & InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.LinhaMatriculaNota & " ON PK_LinhaMatricula = FK_LinhaMatricula "
            s &= "WHERE " & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @idDisciplina"
            s &= " AND " & InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLectivo"
            s &= " AND " & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & " = @idAno"

            ' Only the three filters travel as parameters; the rest of the statement is assembled
            ' from DAL table and column names.
            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, s, SQL.Parameter(Of Integer)("idDisciplina", idDisciplina), SQL.Parameter(Of Integer)("anoLectivo", anoLectivo), SQL.Parameter(Of Integer)("idAno", idAno))
            dt.UnNullify()
            ' The distinct student ids restrict the exam query to students enrolled, in this year
            ' and session, in a class that has this subject.
            Dim lAlunos = dt.Distinct(Of Integer)(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

            s = "SELECT * FROM " & InovarDal.DALENSINOBASICO.Tables.RegistoExame & " "
            ' The student list is written into the SQL text by UtilService.BuildIN, while subject
            ' and session stay parameters, so the exam rows match the same students, subject and
            ' session as the grade rows.
            s &= "WHERE " & InovarDal.DALENSINOBASICO.RegistoExame.Columns.Fk_Aluno & " IN " & UtilService.BuildIN(lAlunos) & " AND " & InovarDal.DALENSINOBASICO.RegistoExame.Columns.Fk_Disciplina & " = @idDisciplina AND " & InovarDal.DALENSINOBASICO.RegistoExame.Columns.AnoLectivo & " = @anoLectivo"
            Dim dtExames As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, s, SQL.Parameter(Of Integer)("idDisciplina", idDisciplina), SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))


            ' Period grades fall into five buckets: 0 and 1 together as the lowest, then 2, 3, 4
            ' and 5 each alone. A row holding any other value lands in no bucket and is left out
            ' of every count and total below.
            Dim drNeg_1P = dt.Select("Nota1P = '1' or Nota1P = '0'")
            Dim drNeg_2P = dt.Select("Nota2P = '1' or Nota2P = '0'")
            Dim drNeg_3P = dt.Select("Nota3P = '1' or Nota3P = '0'")
            Dim drPas_1P = dt.Select("Nota1P = '2'")
            Dim drPas_2P = dt.Select("Nota2P = '2'")
            Dim drPas_3P = dt.Select("Nota3P = '2'")
            Dim drBoa_1P = dt.Select("Nota1P = '3'")
            Dim drBoa_2P = dt.Select("Nota2P = '3'")
            Dim drBoa_3P = dt.Select("Nota3P = '3'")
            Dim drMbo_1P = dt.Select("Nota1P = '4'")
            Dim drMbo_2P = dt.Select("Nota2P = '4'")
            Dim drMbo_3P = dt.Select("Nota3P = '4'")
            Dim drExc_1P = dt.Select("Nota1P = '5'")
            Dim drExc_2P = dt.Select("Nota2P = '5'")
            Dim drExc_3P = dt.Select("Nota3P = '5'")

            ' Grades 3 to 5 count as positive and grades 0 to 2 as the rest, so for each period
            ' noPos plus no equals every row in that period's buckets.
            Dim noPos_1P As Integer = drBoa_1P.Count + drMbo_1P.Count + drExc_1P.Count
            Dim noPos_2P As Integer = drBoa_2P.Count + drMbo_2P.Count + drExc_2P.Count
            Dim noPos_3P As Integer = drBoa_3P.Count + drMbo_3P.Count + drExc_3P.Count
            Dim no_1P As Integer = drNeg_1P.Count + drPas_1P.Count
            Dim no_2P As Integer = drNeg_2P.Count + drPas_2P.Count
            Dim no_3P As Integer = drNeg_3P.Count + drPas_3P.Count


            ' The level of teaching of the school year is read from NomeAnoEscolar and handed to
            ' GetScoreToDT with both exam phase columns, the session, the subject column and the
            ' external student column; the Select calls below read NotaExame from its result, so
            ' that column must exist there.
            Dim anoNivel As Integer = (New InovarDal.DALIDENT.NomeAnoEscolar(idAno)).Fk_NivelEnsino
            Dim exameService As New ExamesService
            Dim dtClass As DataTable = exameService.GetScoreToDT(dtExames, InovarDal.DALENSINOBASICO.RegistoExame.Columns.NotaExame1Fase,
                                                     InovarDal.DALENSINOBASICO.RegistoExame.Columns.NotaExame2Fase,
                                                     "NotaExame",
                                                     anoNivel,
                                                     anoLectivo,
                                                     InovarDal.DALENSINOBASICO.RegistoExame.Columns.Fk_Disciplina,
                                                     InovarDal.DALENSINOBASICO.RegistoExame.Columns.AlunoExterno)
            ' Exam results are bucketed on the values 1 to 5 only; unlike the periods, a NotaExame
            ' of 0 or any other value falls in no bucket and is not part of total_exame.
            Dim drNeg_exame As DataRow() = dtClass.Select("NotaExame = 1")
            Dim drPas_exame As DataRow() = dtClass.Select("NotaExame = 2")
            Dim drBoa_exame As DataRow() = dtClass.Select("NotaExame = 3")
            Dim drMbo_exame As DataRow() = dtClass.Select("NotaExame = 4")
            Dim drExc_exame As DataRow() = dtClass.Select("NotaExame = 5")
            Dim noPos_exame As Integer = drBoa_exame.Count + drMbo_exame.Count + drExc_exame.Count
            Dim no_exame As Integer = drNeg_exame.Count + drPas_exame.Count
            Dim total_exame As Integer = no_exame + noPos_exame

            Dim alunosPorPeriodo As Integer = dt.Rows.Count
            ' NegativasNo_1P sums all five buckets, so it is the number of first-period rows
            ' graded 0 to 5 and serves as the denominator of every first-period percentage; the
            ' next two lines do the same for periods 2 and 3.
            Dim NegativasNo_1P As Integer = drNeg_1P.Count + drPas_1P.Count + drBoa_1P.Count + drMbo_1P.Count + drExc_1P.Count
            Dim NegativasNo_2P As Integer = drNeg_2P.Count + drPas_2P.Count + drBoa_2P.Count + drMbo_2P.Count + drExc_2P.Count
            Dim NegativasNo_3P As Integer = drNeg_3P.Count + drPas_3P.Count + drBoa_3P.Count + drMbo_3P.Count + drExc_3P.Count

            ' Each share is the bucket count times 100 over the period total, rounded to a whole
            ' number with Math.Round's default round-half-to-even rule: 3 of 8 rows gives 37.5 and
            ' becomes 38, while 1 of 8 gives 12.5 and becomes 12. A period with no graded rows
            ' yields 0 for every share.
            Dim percentNegativas_1P As Double = If(NegativasNo_1P = 0, 0, Math.Round((drNeg_1P.Count * 100) / NegativasNo_1P, 0))
            Dim percentNegativas_2P As Double = If(NegativasNo_2P = 0, 0, Math.Round((drNeg_2P.Count * 100) / NegativasNo_2P, 0))
            Dim percentNegativas_3P As Double = If(NegativasNo_3P = 0, 0, Math.Round((drNeg_3P.Count * 100) / NegativasNo_3P, 0))

            ' The exam shares guard on the bucket count instead of total_exame; a nonzero bucket
            ' count means total_exame is at least that count, so the division never meets a zero
            ' denominator, and an empty bucket gives 0 directly.
            Dim percentNegativas_exame As Double = If(drNeg_exame.Count = 0, 0, Math.Round((drNeg_exame.Count * 100) / total_exame, 0))

            Dim percentPasaveis_1P As Double = If(NegativasNo_1P = 0, 0, Math.Round((drPas_1P.Count * 100) / NegativasNo_1P, 0))
            Dim percentPasaveis_2P As Double = If(NegativasNo_2P = 0, 0, Math.Round((drPas_2P.Count * 100) / NegativasNo_2P, 0))
            Dim percentPasaveis_3P As Double = If(NegativasNo_3P = 0, 0, Math.Round((drPas_3P.Count * 100) / NegativasNo_3P, 0))

            Dim percentPasaveis_exame As Double = If(drPas_exame.Count = 0, 0, Math.Round((drPas_exame.Count * 100) / total_exame, 0))


            Dim percentBoa_1P As Double = If(NegativasNo_1P = 0, 0, Math.Round((drBoa_1P.Count * 100) / NegativasNo_1P, 0))
            Dim percentBoa_2P As Double = If(NegativasNo_2P = 0, 0, Math.Round((drBoa_2P.Count * 100) / NegativasNo_2P, 0))
            Dim percentBoa_3P As Double = If(NegativasNo_3P = 0, 0, Math.Round((drBoa_3P.Count * 100) / NegativasNo_3P, 0))

            Dim percentBoa_exame As Double = If(drBoa_exame.Count = 0, 0, Math.Round((drBoa_exame.Count * 100) / total_exame, 0))


            Dim percentMBoa_1P As Double = If(NegativasNo_1P = 0, 0, Math.Round((drMbo_1P.Count * 100) / NegativasNo_1P, 0))
            Dim percentMBoa_2P As Double = If(NegativasNo_2P = 0, 0, Math.Round((drMbo_2P.Count * 100) / NegativasNo_2P, 0))
            Dim percentMBoa_3P As Double = If(NegativasNo_3P = 0, 0, Math.Round((drMbo_3P.Count * 100) / NegativasNo_3P, 0))

            Dim percentMBoa_exame As Double = If(drMbo_exame.Count = 0, 0, Math.Round((drMbo_exame.Count * 100) / total_exame, 0))


            Dim percentExc_1P As Double = If(NegativasNo_1P = 0, 0, Math.Round((drExc_1P.Count * 100) / NegativasNo_1P, 0))
            Dim percentExc_2P As Double = If(NegativasNo_2P = 0, 0, Math.Round((drExc_2P.Count * 100) / NegativasNo_2P, 0))
            Dim percentExc_3P As Double = If(NegativasNo_3P = 0, 0, Math.Round((drExc_3P.Count * 100) / NegativasNo_3P, 0))

            Dim percentExc_exame As Double = If(drExc_exame.Count = 0, 0, Math.Round((drExc_exame.Count * 100) / total_exame, 0))

            ' The positive share of a period is taken over the same denominator as the
            ' single-grade shares, so it equals their sum for grades 3 to 5 before rounding.
            Dim percentPos_1P As Double = If(NegativasNo_1P = 0, 0, Math.Round((noPos_1P * 100) / NegativasNo_1P, 0))
            Dim percentPos_2P As Double = If(NegativasNo_2P = 0, 0, Math.Round((noPos_2P * 100) / NegativasNo_2P, 0))
            Dim percentPos_3P As Double = If(NegativasNo_3P = 0, 0, Math.Round((noPos_3P * 100) / NegativasNo_3P, 0))
            ' This guard checks total_exame, which counts only rows classified 1 to 5, not the raw
            ' exam row count.
            Dim percentPos_exame As Double = If(total_exame = 0, 0, Math.Round((noPos_exame * 100) / total_exame, 0))
            ' Because no and noPos split the same buckets, the low and positive shares of a period
            ' add up to exactly 100 whenever it has graded rows: for 3 of 8, 37.5 rounds to 38 and
            ' 62.5 to 62.
            Dim percentNeg_1P As Double = If(NegativasNo_1P = 0, 0, Math.Round((no_1P * 100) / NegativasNo_1P, 0))
            Dim percentNeg_2P As Double = If(NegativasNo_2P = 0, 0, Math.Round((no_2P * 100) / NegativasNo_2P, 0))
            Dim percentNeg_3P As Double = If(NegativasNo_3P = 0, 0, Math.Round((no_3P * 100) / NegativasNo_3P, 0))
            Dim percentNeg_exame As Double = If(total_exame = 0, 0, Math.Round((no_exame * 100) / total_exame, 0))

            ' The values carry no labels, so their meaning rests only on position; reordering the
            ' arrays below changes what each chart point means.
            Dim dic As New Dictionary(Of Integer, List(Of Double))
            ' The exam list follows the same seven-slot order as the period lists so that all four
            ' can be read the same way.
            dic(0) = New List(Of Double)({percentNegativas_exame, percentPasaveis_exame, percentBoa_exame, percentMBoa_exame, percentExc_exame, percentNeg_exame, percentPos_exame})
            dic(1) = New List(Of Double)({percentNegativas_1P, percentPasaveis_1P, percentBoa_1P, percentMBoa_1P, percentExc_1P, percentNeg_1P, percentPos_1P})
            dic(2) = New List(Of Double)({percentNegativas_2P, percentPasaveis_2P, percentBoa_2P, percentMBoa_2P, percentExc_2P, percentNeg_2P, percentPos_2P})
            dic(3) = New List(Of Double)({percentNegativas_3P, percentPasaveis_3P, percentBoa_3P, percentMBoa_3P, percentExc_3P, percentNeg_3P, percentPos_3P})
            Return dic
        End Function



        ''' <summary>
        ''' Returns, for each class (Pk_Turma) that has grade rows in any of the given subjects, a
        ''' two-entry dictionary: "Exame" with the positive exam share and "3Periodo" with the
        ''' positive third-period share. A class with no grade rows never becomes a key.
        ''' </summary>
        Public Function DaDadosParaGraficoExamesDeAnoDisciplina(ByVal idAno As Int32, lDisciplina As List(Of Int32), anoLectivo As Int32) As Dictionary(Of Integer, Dictionary(Of String, Double))
            Dim util As New GLOBAL_.UtilService
            Dim dicFinal As New Dictionary(Of Integer, Dictionary(Of String, Double))


            Dim s As String = "SELECT " & InovarDal.DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & ", "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & " Nota1P, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & " Nota2P, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & " Nota3P, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva & " Nota1PPositiva, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva & " Nota2PPositiva, "
            s &= InovarDal.DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva & " Nota3PPositiva, "
            ' Pk_Turma is selected so the rows can be split by class later; apart from this column
            ' and the subject filter, the query matches the one in the first method.
            s &= InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " "
            s &= "FROM " & InovarDal.DALENSINOBASICO.Tables.Turma & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.Matricula & " ON " & InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.LinhaMatricula & " ON " & InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.OfertaTurno & " ON " & InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & InovarDal.DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.OfertaCurricular & " ON " & InovarDal.DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.MatrizCurricular & " ON " & InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " "
            s &= "JOIN " & InovarDal.DALENSINOBASICO.Tables.LinhaMatriculaNota & " ON PK_LinhaMatricula = FK_LinhaMatricula "
            ' The subject ids are written into the SQL text as an IN list, so the grade rows of
            ' all given subjects share one table and are counted together for each class.
            s &= "WHERE " & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " IN " & UtilService.BuildIN(lDisciplina)
            s &= " AND " & InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLectivo"
            s &= " AND " & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & " = @idAno"

            ' Only the session and the school year are parameters here, because the subject filter
            ' is already in the text.
            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, s, SQL.Parameter(Of Integer)("anoLectivo", anoLectivo), SQL.Parameter(Of Integer)("idAno", idAno))
            dt.UnNullify()
            Dim anoNivel As Integer = (New InovarDal.DALIDENT.NomeAnoEscolar(idAno)).Fk_NivelEnsino

            ' Each distinct class id becomes one loop pass and one key of dicFinal.
            Dim lTurmas = dt.Distinct(Of Integer)(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma)

            For Each idTurma In lTurmas
                ' dtT holds only the current class's rows; its distinct students bound that
                ' class's exam query.
                Dim dtT = UtilService.SelectToDT(dt, InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & idTurma)
                Dim lAlunos = dtT.Distinct(Of Integer)(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

                '___EXAME____________________________________________________________________________________

                s = "SELECT * FROM " & InovarDal.DALENSINOBASICO.Tables.RegistoExame & " "
                ' One exam query runs per class, so database round trips grow with the number of
                ' classes; it takes the exam records in any of the given subjects for this class's
                ' students and session.
                s &= "WHERE " & InovarDal.DALENSINOBASICO.RegistoExame.Columns.Fk_Aluno & " IN " & UtilService.BuildIN(lAlunos) & " AND " & InovarDal.DALENSINOBASICO.RegistoExame.Columns.Fk_Disciplina & " IN " & UtilService.BuildIN(lDisciplina) & " AND " & InovarDal.DALENSINOBASICO.RegistoExame.Columns.AnoLectivo & " = @anoLectivo"
                Dim dtNotaExame As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, s, SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))
                ' Here only the third period is examined, and each value from 0 to 5 gets its own
                ' bucket instead of 0 and 1 sharing one; rows holding other values are left out of
                ' both counts.
                Dim drNeg_3P = dtT.Select("Nota3P = '0'")
                Dim drPas_3P = dtT.Select("Nota3P = '1'")
                Dim drBoa_3P = dtT.Select("Nota3P = '2'")
                Dim drMbo_3P = dtT.Select("Nota3P = '3'")
                Dim drExc_3P = dtT.Select("Nota3P = '4'")
                Dim drMexc_3P = dtT.Select("Nota3P = '5'")

                ' This sums the counts for grades 3, 4 and 5. no_3P counts every row graded 0 to
                ' 5.
                Dim noPos_3P As Integer = drMbo_3P.Count + drExc_3P.Count + drMexc_3P.Count
                Dim no_3P As Integer = drNeg_3P.Count + drPas_3P.Count + drBoa_3P.Count + drMbo_3P.Count + drExc_3P.Count + drMexc_3P.Count

                Dim exameService As New ExamesService
                ' A new ExamesService is created for each class and receives the same level,
                ' session and column names as in the first method, with only this class's exam
                ' rows.
                Dim dtClass As DataTable = exameService.GetScoreToDT(dtNotaExame, InovarDal.DALENSINOBASICO.RegistoExame.Columns.NotaExame1Fase,
                                                     InovarDal.DALENSINOBASICO.RegistoExame.Columns.NotaExame2Fase,
                                                     "NotaExame",
                                                     anoNivel,
                                                     anoLectivo,
                                                     InovarDal.DALENSINOBASICO.RegistoExame.Columns.Fk_Disciplina,
                                                     InovarDal.DALENSINOBASICO.RegistoExame.Columns.AlunoExterno)
                ' The exam result 0 has its own bucket here, so no_exame covers every row with
                ' NotaExame from 0 to 5, unlike the first method, which ignores 0.
                Dim drNeg_exame As DataRow() = dtClass.Select("NotaExame = 0")
                Dim drPas_exame As DataRow() = dtClass.Select("NotaExame = 1")
                Dim drBoa_exame As DataRow() = dtClass.Select("NotaExame = 2")
                Dim drMbo_exame As DataRow() = dtClass.Select("NotaExame = 3")
                Dim drExc_exame As DataRow() = dtClass.Select("NotaExame = 4")
                Dim drMexc_exame As DataRow() = dtClass.Select("NotaExame = 5")

                ' This sums the exam counts for grades 3, 4 and 5. no_exame counts every row
                ' graded 0 to 5.
                Dim noPos_exame As Integer = drMbo_exame.Count + drExc_exame.Count + drMexc_exame.Count
                Dim no_exame As Integer = drNeg_exame.Count + drPas_exame.Count + drBoa_exame.Count + drMbo_exame.Count + drExc_exame.Count + drMexc_exame.Count

                ' When the denominator is 0, the share is 0, as in the guards used
                ' above.
                Dim percentPosIserir_exame As Double = If(no_exame = 0, 0, Math.Round(noPos_exame / no_exame * 100, 0))
                ' The ratio is divided before being multiplied by 100, giving a Double first: 5
                ' positive rows out of 7 give 71.43, stored as 71.
                Dim percentPos_3P As Double = If(no_3P = 0, 0, Math.Round(noPos_3P / no_3P * 100, 0))
                Dim dic As New Dictionary(Of String, Double)
                dic("Exame") = percentPosIserir_exame
                dic("3Periodo") = percentPos_3P
                ' Assigning by key keeps one entry per class; the ids come from Distinct, so no
                ' class overwrites another.
                dicFinal(idTurma) = dic
            Next
            ' Classes appear in the order Distinct returned them, which callers receive unchanged.
            Return dicFinal


        End Function


    End Class

End Namespace
