' Builds a report table of taught lessons and hours for one class over a date range, with one row
' per subject or module, teacher and shift. Two SQL queries count lesson summaries, first for
' curricular subjects and then for modules. Both left-join the summaries, so an offer with none
' still yields a row with a zero count. Helper services then supply teacher names, module UFCD
' names, shift data and the minutes in one lesson period. Two loops turn each counted row into a
' report row, and all curricular rows are added before the modular ones.
Imports System.Web
Imports InovarDal
Imports MilaLia.Core
Imports InovarDal.SubSonicHelper
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALSEGURANCA
Imports TalroZo.TALROZO
Imports InovarDal.DALMISI
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.InovarProfij
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports MilaLia.Reporting

Namespace InovarProfij
Partial Public Class ImpressoesService

#Region "Folha de Registo Sumários"

    ''' <summary>
    ''' Returns columns disciplina, professor, turno, tempo and horas. Summary dates are filtered
    ''' inclusively between dataInicio and dataTermo.
    ''' </summary>
    Public Function ImprimirMapa083Profij(pkTurma As Integer, dataInicio As DateTime, dataTermo As DateTime) As DataTable

        Dim dt As New DataTable()

        dt.Columns.Add("disciplina", GetType(String))
        dt.Columns.Add("professor", GetType(String))
        ' turno receives the shift count from the shift lookup, or -1 when it gives none; tempo is
        ' the raw summary count and horas that count converted to hours.
        dt.Columns.Add("turno", GetType(Integer))
        dt.Columns.Add("tempo", GetType(Double))
        dt.Columns.Add("horas", GetType(Double))

        dt.AcceptChanges()

        'Obter a UFCD de cada disciplina
        Dim TurmaSv As New ProfessorService
        ' Keyed by the module id that the modular query returns as PK_Disciplina; its Ufcd value
        ' becomes the disciplina text of every modular row.
        Dim DictUFCDsPelasDisciplinas As Dictionary(Of Integer, InovarDal.DALMISI.Cursos_Ufcd)
        DictUFCDsPelasDisciplinas = TurmaSv.DaHashModulosDoCursoPelaTurma(pkTurma)

        Dim turmasProfijService As New TurmasService()

        ' The SQL below reads these by index: 0 summary shift, 1 subject key, 2 offer-shift key, 3
        ' class, 4 subject in the matrix, 5 teacher, 6 summary date, 7 full name, 8 matrix order.
        ' Reordering the array changes the query.
        Dim colsOfertaCurricular As List(Of String) = {ProfessorSumario.Columns.Fk_OfertaTurno, Disciplina.Columns.Pk_Disciplina, OfertaTurno.Columns.Pk_OfertaTurno, OfertaCurricular.Columns.Fk_Turma, MatrizCurricular.Columns.Fk_Disciplina, OfertaProfessor.Columns.Fk_Professor, ProfessorSumario.Columns.DataSumario, Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.Ordem}.ToList()
        ' Same index layout for the modular tables, with the module at positions 1 and 4; position
        ' 7 is not read, because the modular query selects no name and the UFCD map supplies it.
        Dim colsOfertaModular As List(Of String) = {ProfessorSumarioModulo.Columns.Fk_OfertaTurnoModulo, ProfessorSumarioModulo.Columns.Fk_Modulo, OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo, OfertaModular.Columns.Fk_Turma, ProfessorSumarioModulo.Columns.Fk_Modulo, OfertaModuloProfessor.Columns.Fk_Professor, ProfessorSumarioModulo.Columns.DataSumario, ProfessorSumarioModulo.Columns.DataSumario, MatrizModular.Columns.Ordem}.ToList()

        ' COUNT over the summary key skips the NULLs from the left join, so a subject-teacher
        ' offer with no summaries in range gets Tempos = 0. Summaries with
        ' Fk_ProfessorQueFoiSubstituido other than 0 are not counted. The WHERE keeps rows whose
        ' summary shift equals the offer shift, is 0 or is absent, so a summary tied to another
        ' shift is not counted here. Ordering by matrix order keeps subjects in curriculum
        ' sequence.
        Dim sqlCurricular As String =
                "SELECT COUNT(" & ProfessorSumario.Columns.Pk_ProfessorSumario & ") AS Tempos, " &
                colsOfertaCurricular(1) & " AS Pk_Disciplina, " & colsOfertaCurricular(7) & " AS NomeExtenso, PS." & colsOfertaCurricular(0) & " AS Fk_OfertaTurno, " & colsOfertaCurricular(2) & " AS Pk_OfertaTurno, OP." & colsOfertaCurricular(5) & " AS FK_Professor FROM " &
                Tables.OfertaCurricular & " OC INNER JOIN " &
                Tables.MatrizCurricular & " MC ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " INNER JOIN " &
                Tables.OfertaTurno & " OT ON " & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & OfertaTurno.Columns.Fk_OfertaCurricular & " INNER JOIN " &
                Tables.Disciplina & " ON MC." & colsOfertaCurricular(4) & " = " & colsOfertaCurricular(1) & " LEFT OUTER JOIN " &
                Tables.OfertaProfessor & " OP ON " & colsOfertaCurricular(2) & " = OP." & OfertaProfessor.Columns.Fk_OfertaTurno & " LEFT OUTER JOIN " &
                Tables.ProfessorSumario & " PS ON OC." & colsOfertaCurricular(3) & " = PS." & ProfessorSumario.Columns.Fk_Turma & " AND MC." & colsOfertaCurricular(4) & " = PS." & ProfessorSumario.Columns.Fk_Disciplina & " AND OP." & colsOfertaCurricular(5) & " = PS." & ProfessorSumario.Columns.Fk_Professor & " AND PS." & colsOfertaCurricular(6) & " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105) AND PS." & ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido & " = 0 WHERE OC." &
                colsOfertaCurricular(3) & " = @pkTurma  AND (" & colsOfertaCurricular(2) & " = PS." & colsOfertaCurricular(0) & " OR PS." & colsOfertaCurricular(0) & " = 0 OR PS." & colsOfertaCurricular(0) & " IS NULL) GROUP BY " &
                colsOfertaCurricular(1) & ", " & colsOfertaCurricular(7) & ", " & colsOfertaCurricular(8) & ", PS." & colsOfertaCurricular(0) & ", " & colsOfertaCurricular(2) & ", OP." & colsOfertaCurricular(5) & " ORDER BY " & colsOfertaCurricular(8) & ", PS." & colsOfertaCurricular(0) & ", OP." & colsOfertaCurricular(5)

        Dim utilSv As New Global.TalroZo.GLOBAL_.UtilService()

        ' Class id and dates travel as SQL parameters; only table and column names are
        ' concatenated into the text.
        Dim dtTemposSumariosAnuais As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sqlCurricular, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermo", dataTermo))

        '------------------MODULO----------------------
        Dim sqlMod As String =
                "SELECT COUNT(" & ProfessorSumarioModulo.Columns.Pk_ProfessorSumario & ") AS Tempos, MC." & colsOfertaModular(1) & " AS Pk_Disciplina, PS." & colsOfertaModular(0) & " AS Fk_OfertaTurno, " & colsOfertaModular(2) & " AS Pk_OfertaTurno, OP." & colsOfertaModular(5) & " AS FK_Professor FROM " &
                Tables.OfertaModular & " OC INNER JOIN " &
                Tables.MatrizModular & " MC ON " & OfertaModular.Columns.Fk_MatrizModular & " = " & MatrizModular.Columns.Pk_MatrizModular & " INNER JOIN " &
                Tables.OfertaTurnoModulo & " OT ON " & OfertaModular.Columns.Pk_OfertaModular & " = " & OfertaTurnoModulo.Columns.Fk_OfertaModular & " LEFT OUTER JOIN " &
                Tables.OfertaModuloProfessor & " OP ON " & colsOfertaModular(2) & " = OP." & OfertaModuloProfessor.Columns.Fk_OfertaTurnoModulo & " LEFT OUTER JOIN " &
                Tables.ProfessorSumarioModulo & " PS ON OC." & colsOfertaModular(3) & " = PS." & ProfessorSumarioModulo.Columns.Fk_Turma & " AND MC." & colsOfertaModular(4) & " = PS." & ProfessorSumarioModulo.Columns.Fk_Modulo & " AND OP." & colsOfertaModular(5) & " = PS." & ProfessorSumarioModulo.Columns.Fk_Professor & " AND PS." & colsOfertaModular(6) & " BETWEEN @dataInicio AND @dataTermo AND PS." & ProfessorSumarioModulo.Columns.Fk_ProfessorQueFoiSubstituido & " = 0 WHERE OC." &
                colsOfertaModular(3) & " = @pkTurma  AND (" & colsOfertaModular(2) & " = PS." & colsOfertaModular(0) & " OR PS." & colsOfertaModular(0) & " = 0 OR PS." & colsOfertaModular(0) & " IS NULL) GROUP BY MC." &
                colsOfertaModular(1) & ", " & colsOfertaModular(8) & ", PS." & colsOfertaModular(0) & ", " & colsOfertaModular(2) & ", OP." & colsOfertaModular(5) & " ORDER BY " & colsOfertaModular(8) & ", MC." & colsOfertaModular(1) & ", PS." & colsOfertaModular(0) & ", OP." & colsOfertaModular(5)
        ' The modular query compares dates directly and receives only the date part of each bound,
        ' so any time of day in dataInicio or dataTermo has no effect on it.
        Dim dtTemposSumariosAnuaisModular As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sqlMod, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))
        '----------------------------------------------------

        Dim turmaSvNew As New Global.TalroZo.EnsinoBasico.TurmaService()

        'Dicionário com os nomes dos professores
        Dim dictProfessores As Dictionary(Of Integer, InovarDal.DALIDENT.Professor) = Global.TalroZo.EnsinoBasico.UtilService.DaIdentProfs(dtTemposSumariosAnuais.Distinct(Of Integer)("FK_Professor"))
        ' Each query gets its own name map, built from the distinct teacher ids it returned; the
        ' loops look teachers up only in the map of their own query.
        Dim dictProfessoresModular As Dictionary(Of Integer, InovarDal.DALIDENT.Professor) = Global.TalroZo.EnsinoBasico.UtilService.DaIdentProfs(dtTemposSumariosAnuaisModular.Distinct(Of Integer)("FK_Professor"))

        'verifica se são turnos de  mais um professor
        Dim dic_DisciplinasTurnos As New Dictionary(Of Integer, String)
        Dim classTurma As New Global.TalroZo.EnsinoBasico.TurmaServiceNovoLayout()

        ' Keyed by offer-shift id, as the loop reads it with Fk_OfertaTurno; each value is a
        ' string whose two parts are split on '#'.
        dic_DisciplinasTurnos = classTurma.VerificaSeTemTurnos(pkTurma, dtTemposSumariosAnuais.Distinct(Of Integer)("PK_Disciplina"))

        'Verifica se são módulos de mais que um professor
        Dim dic_DisciplinasTurnosModular As Dictionary(Of Integer, String) = turmasProfijService.VerificaSeTemTurnosModulos(pkTurma, dtTemposSumariosAnuaisModular.Distinct(Of Integer)("PK_Disciplina").ToList())

        ' A single period length for the class converts both curricular and modular counts to
        ' hours.
        Dim minutosTempoLectivo As Integer = turmaSvNew.DaMinutosCadaTempoLectivo(pkTurma)

        ' Shared by both loops and holds the composite keys already handled.
        Dim disciplinasJaPercorridas As New List(Of String)

        For Each row As DataRow In dtTemposSumariosAnuais.Rows

            ' The offer's own shift id is passed alongside the summary's shift, which is null on
            ' rows with no summaries.
            Dim Fk_OfertaTurno As Integer = utilSv.TryGetValue(Of Integer)(row("FK_OfertaTurno"), row("PK_OfertaTurno"))
            Dim tempos As Integer = CType(row("Tempos"), Integer)
            Dim fk_Prof As Integer = utilSv.TryGetValue(Of Integer)(row("FK_Professor"), 0)

            ' Each loop prefixes its own keys, so modular and curricular rows never share a key.
            ' The parts are joined with a separator: subject 5, 12 lessons,
            ' shift 30 and teacher 7 give "C|5|12|30|7".
            Dim uniquerowAux As String = "C|" & DataRows.Try(row, "PK_Disciplina", 0) & "|" & tempos & "|" & Fk_OfertaTurno & "|" & fk_Prof

            ' A row repeating subject, count, shift and teacher is processed once; because the
            ' count is part of the key, two rows that differ only in count are both kept.
            If disciplinasJaPercorridas.Contains(uniquerowAux) Then Continue For

            disciplinasJaPercorridas.Add(uniquerowAux)

            Dim qntdTurno As Integer = -1

            If dic_DisciplinasTurnos.ContainsKey(Fk_OfertaTurno) Then

                ' The first part is converted to Boolean and the second to Integer: "True#2" sets
                ' qntdTurno to 2, while a false first part or a missing key leaves -1.
                If dic_DisciplinasTurnos(Fk_OfertaTurno).Split("#")(0) Then

                    qntdTurno = dic_DisciplinasTurnos(Fk_OfertaTurno).Split("#")(1)

                End If

            End If

            '------------------------------------------------------------------------------

            Dim horas As Double = Math.Round((tempos * minutosTempoLectivo) / 60, 2)

            ' Subject rows with no teacher identity record, e.g. a subject with no teacher, are left
            ' out of the report.
            If dictProfessores.ContainsKey(fk_Prof) Then dt.Rows.Add(row("NomeExtenso"), dictProfessores(fk_Prof).Nome, qntdTurno, tempos, horas)

        Next

        ' Mirrors the curricular loop using the modular shift lookup and teacher map; names come
        ' from the UFCD map instead of the query.
        For Each row As DataRow In dtTemposSumariosAnuaisModular.Rows

            ' Same shift choice as the curricular loop: the summary's shift with the offer's shift
            ' passed beside it.
            Dim Fk_OfertaTurno As Integer = utilSv.TryGetValue(Of Integer)(row("FK_OfertaTurno"), row("PK_OfertaTurno"))
            Dim tempos As Integer = CType(row("Tempos"), Integer)
            Dim fk_Prof As Integer = utilSv.TryGetValue(Of Integer)(row("FK_Professor"), 0)
            Dim uniquerowAux As String = "M|" & DataRows.Try(row, "PK_Disciplina", 0) & "|" & tempos & "|" & Fk_OfertaTurno & "|" & fk_Prof
            If disciplinasJaPercorridas.Contains(uniquerowAux) Then Continue For

            disciplinasJaPercorridas.Add(uniquerowAux)

            Dim qntdTurno As Integer = -1

            If dic_DisciplinasTurnosModular.ContainsKey(Fk_OfertaTurno) Then

                If dic_DisciplinasTurnosModular(Fk_OfertaTurno).Split("#")(0) Then
                    qntdTurno = dic_DisciplinasTurnosModular(Fk_OfertaTurno).Split("#")(1)
                End If
            End If

            ' The / operator divides in floating point before rounding to two places: 12 periods
            ' of 50 minutes give 600 / 60 = 10.00 hours, and 7 periods of 45 minutes give 315 / 60
            ' = 5.25.
            Dim horas As Double = Math.Round((tempos * minutosTempoLectivo) / 60, 2)

            If dictProfessoresModular.ContainsKey(fk_Prof) Then
                ' The module id must be a key of the UFCD map; a missing id makes the dictionary
                ' indexer throw KeyNotFoundException and the whole report call fails.
                dt.Rows.Add(DictUFCDsPelasDisciplinas(DataRows.Try(row, "PK_Disciplina", 0)).Ufcd, dictProfessoresModular(fk_Prof).Nome, qntdTurno, tempos, horas)
            End If

        Next

        ' Marks every added row as unchanged, so the caller receives a table with no pending row
        ' states.
        dt.AcceptChanges()

        Return dt

    End Function

#End Region

End Class
End Namespace
