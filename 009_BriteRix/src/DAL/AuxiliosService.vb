' Corrects the curricular matrix stored on student recovery-exam and corrective-measure records
' for a school year, and builds absence and lesson-summary datasets for a year and a date range.
' Each update method runs two queries through UtilService.GetDataSet on the cnn connection. The
' first query returns the matrix that each record now holds. The second returns the matrices of
' the curricular distributions offered to the same enrollments. The offered rows are grouped per
' enrollment, each stored record is checked against them, and a mismatching record is rewritten
' with UtilService.ExecuteSQL. The two private getters only build a query and return its DataSet.
Imports SubSonic
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack



Namespace DAL
    Partial Public Class AuxiliosService

        ''' <summary>
        ''' Default connection string of the "SubSonicProvider" data service; every query and update
        ''' below runs against it.
        ''' </summary>
        Private cnn As String = DataService.GetInstance("SubSonicProvider").DefaultConnectionString
        ''' <summary>
        ''' Default connection string of the "SubSonicProviderIdentificacao" data service; both
        ''' fields are filled from their initializers whenever an instance is created.
        ''' </summary>
        Private cnnIdent As String = DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString

#Region "Para realizacao de testes com os dados"

        ''' <summary>
        ''' Metodo que serviu para corrigir a matriz curricular nas provas de recuperacao 
        ''' </summary>    
        Public Sub UpdateMatrizProvasRecuperacao(AnoLetivo As Integer)

            Dim str As String = ""
            Dim dsProva As New DataSet
            Dim util As New UtilService
            ' Maps an enrollment id to its offered entries, each stored as
            ' "matrix#discipline#name" so one string carries the matrix and discipline used in the
            ' matching loop.
            Dim dicProvasPorMatricula As New Dictionary(Of Integer, List(Of String))

            ' First query: for each recovery-exam record whose enrollment belongs to a class of
            ' AnoLetivo, the matrix the record stores now and that matrix's discipline. Grouping
            ' on every selected column returns each combination once, even when an enrollment has
            ' several enrollment lines.
            str = "SELECT M_EstatutoAlunoProvasRecuperacao.FK_Matricula, M_EstatutoAlunoProvasRecuperacao.FK_MatrizCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso "
            str &= "FROM M_OfertaTurno INNER JOIN "
            str &= "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
            str &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
            str &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma RIGHT OUTER JOIN "
            str &= "C_MatrizCurricular INNER JOIN "
            str &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
            str &= "M_EstatutoAlunoProvasRecuperacao ON C_MatrizCurricular.PK_MatrizCurricular = M_EstatutoAlunoProvasRecuperacao.FK_MatrizCurricular ON "
            str &= "M_LinhaMatricula.FK_Matricula = M_EstatutoAlunoProvasRecuperacao.FK_Matricula "
            str &= "WHERE (M_Turma.AnoLectivo = " & AnoLetivo & ") "
            str &= "GROUP BY M_EstatutoAlunoProvasRecuperacao.FK_Matricula, M_EstatutoAlunoProvasRecuperacao.FK_MatrizCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso"

            Dim dsProvasMatriculas As DataSet = util.GetDataSet(cnn, str)


            ' Second query: the matrix of the curricular distribution behind each offer the
            ' enrollment is placed in, with its discipline. The WHERE on M_Turma.AnoLectivo
            ' discards rows where the outer joins found no class, so only enrollments placed in a
            ' class of that year remain.
            str = "SELECT C_DistribuicaoCurricular.FK_MatrizCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_EstatutoAlunoProvasRecuperacao.FK_Matricula "
            str &= "FROM M_EstatutoAlunoProvasRecuperacao LEFT OUTER JOIN "
            str &= "M_OfertaTurno INNER JOIN "
            str &= "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
            str &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
            str &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma RIGHT OUTER JOIN "
            str &= "C_MatrizCurricular INNER JOIN "
            str &= "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
            str &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina ON "
            str &= "M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular ON "
            str &= "M_EstatutoAlunoProvasRecuperacao.FK_Matricula = M_LinhaMatricula.FK_Matricula "
            str &= "WHERE (M_Turma.AnoLectivo = " & AnoLetivo & ") "
            str &= "GROUP BY C_DistribuicaoCurricular.FK_MatrizCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_EstatutoAlunoProvasRecuperacao.FK_Matricula"

            dsProva = util.GetDataSet(cnn, str)

            'Faço o distinct das matriculas onde quero iterar
            Dim distinctProvas As List(Of Integer) = dsProva.Tables(0).Distinct("FK_Matricula")

            ' Builds the offered list of each enrollment; the row filter concatenates the id
            ' unquoted, which works because FK_Matricula is an integer column.
            For i As Integer = 0 To distinctProvas.Count - 1 Step 1
                Dim auxiliaProvas As New List(Of String)
                Dim drProva() As DataRow = dsProva.Tables(0).Select("FK_Matricula = " & distinctProvas(i) & "")

                For Each drPro In drProva

                    ' Null columns become 0 or an empty name through TryGetValue, so an offered
                    ' row without a matrix yields a 0 candidate that the later matNova <> 0 check
                    ' ignores.
                    Dim PKdisciplina As Integer = util.TryGetValue(Of Integer)(drPro("PK_Disciplina"), 0)
                    Dim Nome As String = util.TryGetValue(Of String)(drPro("NomeExtenso"), "")
                    Dim matriz As Integer = util.TryGetValue(Of Integer)(drPro("FK_MatrizCurricular"), 0)

                    ' For matrix 9 and discipline 7 the entry reads "9#7#" followed by the name;
                    ' only parts 0 and 1 are read later, so a '#' inside the name cannot shift
                    ' them.
                    Dim strAux As String = matriz & "#" & PKdisciplina & "#" & Nome
                    auxiliaProvas.Add(strAux)
                Next

                ' The ids come from a distinct list, so the guard only matters if a value repeats;
                ' the first list built for an enrollment is then kept.
                If dicProvasPorMatricula.ContainsKey(distinctProvas.Item(i)) = False Then
                    dicProvasPorMatricula.Add(distinctProvas.Item(i), auxiliaProvas)
                End If

            Next

            ' Second pass: each stored record of an enrollment is compared with that enrollment's
            ' offered entries.
            For Each codM As Integer In dicProvasPorMatricula.Keys

                Dim lstProvasIzi As List(Of String) = dicProvasPorMatricula.Item(codM)
                ' An enrollment whose stored records were not returned by the first query gets no
                ' rows here, so nothing is updated for it.
                Dim drProvasMatriculas() As DataRow = dsProvasMatriculas.Tables(0).Select("FK_Matricula = " & codM & "")

                For Each dr In drProvasMatriculas
                    Dim matAntiga As Integer = util.TryGetValue(Of Integer)(dr("FK_MatrizCurricular"), 0)
                    Dim PKdisciplina As Integer = util.TryGetValue(Of Integer)(dr("PK_Disciplina"), 0)

                    Dim Consta As Boolean = False
                    Dim matNova As Integer = 0

                    ' On each entry the discipline is checked first and then the matrix. A
                    ' discipline match records a candidate matrix, and a later match overwrites
                    ' it, so the last matching entry wins. Finding the stored matrix in any entry,
                    ' whatever its discipline, marks the record as correct and stops the scan.
                    For jo As Integer = 0 To lstProvasIzi.Count - 1

                        Dim partes() As String = Split(lstProvasIzi(jo), "#")

                        If PKdisciplina = CInt(partes(1)) Then
                            matNova = CInt(partes(0))
                        End If

                        If matAntiga = CInt(partes(0)) Then
                            Consta = True
                            Exit For
                        End If

                    Next

                    ' Example: stored matrix 5 for discipline 7, offered entries "9#7#…" and
                    ' "12#3#…". No entry has matrix 5, and the discipline match gives matNova 9,
                    ' so the record moves to matrix 9. Nothing changes if no offered entry shares
                    ' the discipline.
                    If Consta = False And matNova <> 0 Then

                        ' The WHERE matches on enrollment and old matrix, so every record of that
                        ' enrollment holding the old matrix is moved together. ModifiedON and
                        ' ModifiedBY mark the row as changed by this routine.
                        str = "UPDATE M_EstatutoAlunoProvasRecuperacao SET FK_MatrizCurricular = " & matNova & ", ModifiedON = GETDATE(), ModifiedBY = 'AUXILIO CORRIGE MATRIZ CURRICULAR' "
                        str &= "WHERE (FK_Matricula = " & codM & ") AND (FK_MatrizCurricular = " & matAntiga & ")"

                        UtilService.ExecuteSQL(cnn, str)

                    End If

                Next
            Next

        End Sub


        ''' <summary>
        ''' Applies the same two-query matching and update as the recovery-exam routine to
        ''' M_EstatutoAlunoMedidasCorrectivas. A corrective-measure record gets the offered matrix
        ''' of its discipline when its stored matrix is not among those offered to the enrollment.
        ''' </summary>
        Public Sub UpdateMatrizMedidasCorretivas(AnoLetivo As Integer)

            Dim str As String = ""
            Dim dsMed As New DataSet
            Dim util As New UtilService
            Dim dicMedPorMatricula As New Dictionary(Of Integer, List(Of String))

            ' Stored matrix and discipline of each corrective-measure record whose enrollment is
            ' in a class of AnoLetivo, one row per distinct combination.
            str = "SELECT M_EstatutoAlunoMedidasCorrectivas.FK_Matricula, M_EstatutoAlunoMedidasCorrectivas.FK_MatrizCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso "
            str &= "FROM M_OfertaTurno INNER JOIN "
            str &= "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
            str &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
            str &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma RIGHT OUTER JOIN "
            str &= "C_MatrizCurricular INNER JOIN "
            str &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
            str &= "M_EstatutoAlunoMedidasCorrectivas ON C_MatrizCurricular.PK_MatrizCurricular = M_EstatutoAlunoMedidasCorrectivas.FK_MatrizCurricular ON "
            str &= "M_LinhaMatricula.FK_Matricula = M_EstatutoAlunoMedidasCorrectivas.FK_Matricula "
            str &= "WHERE (M_Turma.AnoLectivo = " & AnoLetivo & ") "
            str &= "GROUP BY M_EstatutoAlunoMedidasCorrectivas.FK_Matricula, M_EstatutoAlunoMedidasCorrectivas.FK_MatrizCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso"

            Dim dsMedidasMatriculas As DataSet = util.GetDataSet(cnn, str)


            ' Matrices offered to the enrollments that have corrective-measure records; the
            ' AnoLectivo filter keeps only rows where the outer joins reached a class of that
            ' year.
            str = "SELECT C_DistribuicaoCurricular.FK_MatrizCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_EstatutoAlunoMedidasCorrectivas.FK_Matricula "
            str &= "FROM M_EstatutoAlunoMedidasCorrectivas LEFT OUTER JOIN "
            str &= "M_OfertaTurno INNER JOIN "
            str &= "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
            str &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
            str &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma RIGHT OUTER JOIN "
            str &= "C_MatrizCurricular INNER JOIN "
            str &= "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
            str &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina ON "
            str &= "M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular ON "
            str &= "M_EstatutoAlunoMedidasCorrectivas.FK_Matricula = M_LinhaMatricula.FK_Matricula "
            str &= "WHERE (M_Turma.AnoLectivo = " & AnoLetivo & ") "
            str &= "GROUP BY C_DistribuicaoCurricular.FK_MatrizCurricular, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_EstatutoAlunoMedidasCorrectivas.FK_Matricula"

            dsMed = util.GetDataSet(cnn, str)

            'Faço o distinct das matriculas onde quero iterar
            Dim distinctMed As List(Of Integer) = dsMed.Tables(0).Distinct("FK_Matricula")

            ' Groups the offered rows per enrollment as "matrix#discipline#name" entries, with
            ' null columns read as 0 or an empty name.
            For i As Integer = 0 To distinctMed.Count - 1 Step 1
                Dim auxiliaMedidas As New List(Of String)
                Dim drMedidas() As DataRow = dsMed.Tables(0).Select("FK_Matricula = " & distinctMed(i) & "")

                For Each drMe In drMedidas

                    Dim PKdisciplina As Integer = util.TryGetValue(Of Integer)(drMe("PK_Disciplina"), 0)
                    Dim Nome As String = util.TryGetValue(Of String)(drMe("NomeExtenso"), "")
                    Dim matriz As Integer = util.TryGetValue(Of Integer)(drMe("FK_MatrizCurricular"), 0)

                    Dim strAux As String = matriz & "#" & PKdisciplina & "#" & Nome
                    auxiliaMedidas.Add(strAux)
                Next

                If dicMedPorMatricula.ContainsKey(distinctMed.Item(i)) = False Then
                    dicMedPorMatricula.Add(distinctMed.Item(i), auxiliaMedidas)
                End If
            Next

            For Each codM As Integer In dicMedPorMatricula.Keys

                Dim lstMedidasIzi As List(Of String) = dicMedPorMatricula.Item(codM)
                Dim drMedidasMatriculas() As DataRow = dsMedidasMatriculas.Tables(0).Select("FK_Matricula = " & codM & "")

                For Each dr In drMedidasMatriculas
                    Dim matAntiga As Integer = util.TryGetValue(Of Integer)(dr("FK_MatrizCurricular"), 0)
                    Dim PKdisciplina As Integer = util.TryGetValue(Of Integer)(dr("PK_Disciplina"), 0)

                    Dim Consta As Boolean = False
                    Dim matNova As Integer = 0

                    ' The same scan as above: the last discipline match supplies the candidate,
                    ' and finding the stored matrix in any entry ends the scan with no update.
                    For jo As Integer = 0 To lstMedidasIzi.Count - 1

                        Dim partes() As String = Split(lstMedidasIzi(jo), "#")

                        If PKdisciplina = CInt(partes(1)) Then
                            matNova = CInt(partes(0))
                        End If

                        If matAntiga = CInt(partes(0)) Then
                            Consta = True
                            Exit For
                        End If

                    Next

                    ' A record is rewritten only when its matrix is absent from the offered list
                    ' and a non-zero matrix of the same discipline was found.
                    If Consta = False And matNova <> 0 Then

                        str = "UPDATE M_EstatutoAlunoMedidasCorrectivas SET FK_MatrizCurricular = " & matNova & ", ModifiedON = GETDATE(), ModifiedBY = 'AUXILIO CORRIGE MATRIZ CURRICULAR' "
                        str &= "WHERE (FK_Matricula = " & codM & ") AND (FK_MatrizCurricular = " & matAntiga & ")"

                        UtilService.ExecuteSQL(cnn, str)

                    End If

                Next
            Next

        End Sub

        ''' <summary>
        ''' Returns one row per absence time of each student, with its class, discipline name,
        ''' absence-type letter, date and time slot, for classes of AnoLetivo. Inicio and Fim are
        ''' date strings that SQL Server converts with style 105 (dd-mm-yyyy); a string in another
        ''' layout fails the conversion when the query runs.
        ''' </summary>
        Private Function GetTabelaFaltas(AnoLetivo As Integer, Inicio As String, Fim As String) As DataSet

            Dim str As String = ""
            Dim u As New UtilService

            str = "SELECT PK_Turma, C_Disciplina.NomeExtenso AS Disciplina, D_TipoFalta.Letra AS TipoFalta, M_Matricula.FK_Aluno, M_TempoTipoFalta.PK_TempoTipoFalta, "
            str &= "M_LinhaMatriculaFalta.DataFalta, M_TempoTipoFalta.Tempo "
            str &= "FROM C_MatrizCurricular INNER JOIN "
            str &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
            str &= "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
            str &= "M_LinhaMatricula INNER JOIN "
            str &= "M_LinhaMatriculaFalta ON M_LinhaMatricula.PK_LinhaMatricula = M_LinhaMatriculaFalta.FK_LinhaMatricula INNER JOIN "
            str &= "M_TempoTipoFalta ON M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta = M_TempoTipoFalta.FK_LinhaMatriculaFalta INNER JOIN "
            str &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
            str &= "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
            str &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular ON "
            str &= "C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular INNER JOIN "
            str &= "D_TipoFalta ON M_TempoTipoFalta.Fk_TipoFalta = D_TipoFalta.PK_TipoFalta INNER JOIN "
            str &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
            ' Single quotes in the date strings are doubled so each value stays one SQL literal.
            ' BETWEEN includes both ends, but Fim converts to midnight, so a DataFalta carrying a
            ' later time on the Fim day falls outside the range.
            str &= "WHERE (M_Turma.AnoLectivo = " & AnoLetivo & ") AND (M_LinhaMatriculaFalta.DataFalta BETWEEN CONVERT(datetime, '" & Replace(Inicio, "'", "''") & "', 105) AND CONVERT(datetime, '" & Replace(Fim, "'", "''") & "', 105)) "
            ' Grouping on every selected column returns each combination once; PK_TempoTipoFalta
            ' is included, so separate absence-time rows with equal values stay as separate rows.
            str &= "GROUP BY PK_Turma, M_Matricula.FK_Aluno, C_Disciplina.NomeExtenso, D_TipoFalta.Letra, M_TempoTipoFalta.PK_TempoTipoFalta, M_LinhaMatriculaFalta.DataFalta, M_TempoTipoFalta.Tempo"

            Return u.GetDataSet(cnn, str)

        End Function

        ''' <summary>
        ''' Returns lesson summaries for classes of AnoLetivo with class, discipline name, summary
        ''' date, time slot and module code and designation, limited to DataSumario between Inicio
        ''' and Fim (both dd-mm-yyyy, converted with style 105).
        ''' </summary>
        Private Function GetTabelaSumarios(AnoLetivo As Integer, Inicio As String, Fim As String) As DataSet

            Dim str As String = ""
            Dim u As New UtilService


            str = "SELECT PK_Turma, C_Disciplina.NomeExtenso AS Disciplina, P_ProfessorSumario.DataSumario, D_AnoLectivoTempoLectivo.Tempo, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao "
            str &= "FROM C_MatrizCurricular INNER JOIN "
            str &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
            str &= "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
            str &= "M_OfertaTurno INNER JOIN "
            str &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular ON "
            str &= "C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular INNER JOIN "
            str &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
            str &= "M_DistribuicaoModulo ON M_OfertaCurricular.PK_OfertaCurricular = M_DistribuicaoModulo.FK_OfertaCurricular INNER JOIN "
            str &= "C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular INNER JOIN "
            ' A summary is joined only when its class, discipline and module distribution all
            ' match the same curricular offer. A summary whose module distribution belongs to
            ' another offer is therefore left out.
            str &= "P_ProfessorSumario ON M_Turma.PK_Turma = P_ProfessorSumario.FK_Turma AND C_MatrizCurricular.FK_Disciplina = P_ProfessorSumario.FK_Disciplina AND  "
            str &= "M_DistribuicaoModulo.PK_DistribuicaoModulo = P_ProfessorSumario.FK_DistribuicaoModulo INNER JOIN "
            str &= "D_AnoLectivoTempoLectivo ON P_ProfessorSumario.FK_TempoLectivo = D_AnoLectivoTempoLectivo.PK_AnoLectivoTempoLectivo "
            ' Quote doubling and the inclusive BETWEEN work as in the absence query; summaries
            ' timed after midnight on the Fim day are excluded.
            str &= "WHERE (M_Turma.AnoLectivo = " & AnoLetivo & ") AND (P_ProfessorSumario.DataSumario BETWEEN CONVERT(datetime, '" & Replace(Inicio, "'", "''") & "', 105) AND CONVERT(datetime, '" & Replace(Fim, "'", "''") & "', 105)) "
            str &= "GROUP BY PK_Turma, C_Disciplina.NomeExtenso, P_ProfessorSumario.DataSumario, D_AnoLectivoTempoLectivo.Tempo, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao"

            Return u.GetDataSet(cnn, str)

        End Function

#End Region

    End Class
End Namespace
