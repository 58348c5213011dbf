' Rebuilds and reads a per-school-year snapshot of enrolment grades used for charts.
' ActualizaDados deletes the stored chart rows for a year and runs a join that returns one row per
' graded enrolment line, with class, teacher and subject keys and the value and pass flag for each
' of three terms. It then saves those rows in batches and stamps a sync record whose description
' is built from the year. DaToolTipDeSincronizacao reads a sync record back by that same
' description text and formats its timestamp. DadosAno runs the same query for reading only,
' optionally narrowed to one school.
Imports SubSonic
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class AnaliseService

    ''' <summary>
    ''' Loads the sync record whose Descricao equals txt, so passing "Graficos Bascico - " followed
    ''' by a year returns the time ActualizaDados last finished building that year.
    ''' </summary>
    Public Function DaToolTipDeSincronizacao(ByVal txt As String) As String
        Dim r As New GalmelioDal.DALIMAGENS.RegistoSincronizacao(GalmelioDal.DALIMAGENS.RegistoSincronizacao.Columns.Descricao, txt)
        ' The date part comes from the To_ddmmyyyy_ZeroPadded extension and the time part from
        ' ToShortTimeString, which follows the current culture; the two are joined with " - ".
        Return r.Data.To_ddmmyyyy_ZeroPadded().ToString & " - " & r.Data.ToShortTimeString.ToString
    End Function

    ''' <summary>
    ''' Replaces every stored chart row for AnoLectivo with a fresh copy taken from the enrolment
    ''' and grade tables, then records when this was done.
    ''' </summary>
    Public Sub ActualizaDados(ByVal AnoLectivo As Integer)

        ' Deleting first means a rerun for the same year replaces its rows instead of adding
        ' duplicates; other years are untouched.
        ActiveRecord(Of DALIMAGENS.ArmazenamentoDadosAvaliacoesGrafico).Delete(DALIMAGENS.ArmazenamentoDadosAvaliacoesGrafico.Columns.AnoLectivo, AnoLectivo)
        ' The aliases Fk_Ano and Nota1P through Nota3PPositiva are read back by name in the loop,
        ' so any rename here must be made there too.
        Dim query As String = "SELECT " & Tables.Matricula & "." & Matricula.Columns.Fk_AnoNaTurma & " AS Fk_Ano, " & Tables.Turma & "." & Turma.Columns.AnoLectivo & ", " & Tables.Turma & "." & Turma.Columns.Designacao & ", " & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_Professor & ", " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & ", " & Tables.Turma & "." & Turma.Columns.Pk_Turma & ", " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & ", " & Tables.Matricula & "." & Matricula.Columns.TemInternet & ", " & Tables.Matricula & "." & Matricula.Columns.TemComputador & ", tblQuantitativaQualitativa1Periodo.Valor AS Nota1P, tblQuantitativaQualitativa2Periodo.Valor AS Nota2P, tblQuantitativaQualitativa3Periodo.Valor AS Nota3P, tblQuantitativaQualitativa1Periodo.NotaPositiva AS Nota1PPositiva, tblQuantitativaQualitativa2Periodo.NotaPositiva AS Nota2PPositiva, tblQuantitativaQualitativa3Periodo.NotaPositiva AS Nota3PPositiva, " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & ", " & Tables.Turma & "." & Turma.Columns.Fk_Escola & " "
        ' The joins are nested: LinhaMatricula joins LinhaMatriculaNota and OfertaTurno first,
        ' that result gets its ON against OfertaCurricular, and the whole group gets its ON
        ' against Turma, so each ON clause closes the innermost open join.
        query &= "FROM " & Tables.Turma & " INNER JOIN "
        query &= Tables.OfertaCurricular & " INNER JOIN "
        query &= Tables.LinhaMatricula & " INNER JOIN "
        query &= Tables.LinhaMatriculaNota & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & Tables.LinhaMatriculaNota & "." & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " INNER JOIN "
        query &= Tables.OfertaTurno & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " ON "
        query &= Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Fk_OfertaCurricular & " ON " & Tables.Turma & "." & Turma.Columns.Pk_Turma & " = " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " INNER JOIN "
        query &= Tables.MatrizCurricular & " ON " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " INNER JOIN "
        query &= Tables.Matricula & " ON " & LinhaMatricula.Columns.Fk_Matricula & " = " & Tables.Matricula & "." & Matricula.Columns.Pk_Matricula & " LEFT OUTER JOIN "
        ' A left join keeps lines whose turno has no teacher, leaving Fk_Professor null; a turno
        ' with several teachers yields one row per teacher.
        query &= Tables.OfertaProfessor & " ON " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " = " & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_OfertaTurno & " "
        query &= "INNER JOIN " & Tables.DistribuicaoCurricular & " ON " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " "
        ' The same grade table is joined three times under different aliases, one per term; left
        ' joins keep a line whose term has no grade, with that term's columns null.
        query &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa1Periodo "
        ' These ON clauses name M_LinhaMatriculaNotas literally, so they resolve only while
        ' Tables.LinhaMatriculaNota produces that name.
        query &= "ON tblQuantitativaQualitativa1Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa1Periodo "
        query &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa2Periodo "
        query &= "ON tblQuantitativaQualitativa2Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa2Periodo "
        query &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa3Periodo "
        query &= "ON tblQuantitativaQualitativa3Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa3Periodo "
        query &= "WHERE " & Tables.Turma & "." & Turma.Columns.AnoLectivo & " = @AnoLectivo"
        ' Only enrolments whose level is one of the listed values and subjects with a nonzero
        ' evaluation type are included.
        query &= " AND " & Matricula.Columns.Fk_Nivel & " IN (1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13) "
        query &= " AND " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " <> 0"

        Dim _UtilService As New GLOBAL_.UtilService

        ' The year goes in as the @AnoLectivo parameter rather than being concatenated into the
        ' text.
        Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, query, SQL.Parameter("AnoLectivo", AnoLectivo))
        dt.UnNullify()

        Dim DadosAvaliacoesGraficoColl As New DALIMAGENS.ArmazenamentoDadosAvaliacoesGraficoCollection
        Dim i As Integer = 0
        For Each dr As DataRow In dt.Rows

            i += 1

            ' Fk_Professor and the grade columns can be null in the raw result because of the left
            ' joins; these direct casts rely on the table having been passed through UnNullify
            ' above.
            Dim Fk_Ano As Integer = dr("Fk_Ano")
            Dim AnoLectivoLinha As Integer = dr(Turma.Columns.AnoLectivo)
            Dim TurmaDesignacao As String = dr(Turma.Columns.Designacao)
            Dim Fk_Professor As Integer = dr(OfertaProfessor.Columns.Fk_Professor)
            Dim Fk_Disciplina As Integer = dr(MatrizCurricular.Columns.Fk_Disciplina)
            Dim Pk_Turma As Integer = dr(Turma.Columns.Pk_Turma)
            Dim Fk_Matricula As Integer = dr(LinhaMatricula.Columns.Fk_Matricula)
            Dim TemInternet As Boolean = _UtilService.TryGetValue(Of Boolean)(dr(Matricula.Columns.TemInternet), False)
            Dim TemComputador As Boolean = _UtilService.TryGetValue(Of Boolean)(dr(Matricula.Columns.TemComputador), False)
            Dim Nota1P As String = _UtilService.TryGetValue(Of String)(dr("Nota1P"), "")
            Dim Nota2P As String = _UtilService.TryGetValue(Of String)(dr("Nota2P"), "")
            Dim Nota3P As String = _UtilService.TryGetValue(Of String)(dr("Nota3P"), "")
            Dim Nota1PPositiva As Boolean = _UtilService.TryGetValue(Of Boolean)(dr("Nota1PPositiva"), False)
            Dim Nota2PPositiva As Boolean = _UtilService.TryGetValue(Of Boolean)(dr("Nota2PPositiva"), False)
            Dim Nota3PPositiva As Boolean = _UtilService.TryGetValue(Of Boolean)(dr("Nota3PPositiva"), False)
            Dim Fk_TipoAvaliacao As Integer = dr(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao)
            Dim Fk_Escola As Integer = dr(Turma.Columns.Fk_Escola)

            ' A line is stored when at least one term has a value, e.g. Nota1P "3" with Nota2P and
            ' Nota3P empty is kept; only lines with all three terms empty are skipped.
            If Nota1P = "" And Nota2P = "" And Nota3P = "" Then Continue For

            Dim DadosAvaliacoesGraficoObj As New DALIMAGENS.ArmazenamentoDadosAvaliacoesGrafico()

            DadosAvaliacoesGraficoObj.Fk_Escola = Fk_Escola
            DadosAvaliacoesGraficoObj.Fk_Ano = Fk_Ano
            DadosAvaliacoesGraficoObj.AnoLectivo = AnoLectivoLinha
            DadosAvaliacoesGraficoObj.Designacao = TurmaDesignacao
            DadosAvaliacoesGraficoObj.Fk_Professor = Fk_Professor
            DadosAvaliacoesGraficoObj.Fk_Disciplina = Fk_Disciplina
            DadosAvaliacoesGraficoObj.Pk_Turma = Pk_Turma
            DadosAvaliacoesGraficoObj.Fk_Matricula = Fk_Matricula
            DadosAvaliacoesGraficoObj.TemInternet = TemInternet
            DadosAvaliacoesGraficoObj.TemComputador = TemComputador
            DadosAvaliacoesGraficoObj.Nota1P = Nota1P
            DadosAvaliacoesGraficoObj.Nota2P = Nota2P
            DadosAvaliacoesGraficoObj.Nota3P = Nota3P
            DadosAvaliacoesGraficoObj.Nota1PPositiva = Nota1PPositiva
            DadosAvaliacoesGraficoObj.Nota2PPositiva = Nota2PPositiva
            DadosAvaliacoesGraficoObj.Nota3PPositiva = Nota3PPositiva
            DadosAvaliacoesGraficoObj.Fk_TipoAvaliacao = Fk_TipoAvaliacao

            DadosAvaliacoesGraficoColl.Add(DadosAvaliacoesGraficoObj)

            ' i counts every row read, skipped ones included, and this test runs only after an
            ' Add; when it hits 100 the collection is saved and replaced so that saves happen in
            ' groups rather than all at the end.
            If i = 100 Then
                DadosAvaliacoesGraficoColl.BatchSave()
                DadosAvaliacoesGraficoColl = New DALIMAGENS.ArmazenamentoDadosAvaliacoesGraficoCollection
                i = 0
            End If

        Next

        ' The constructor looks the record up by Descricao, so repeated rebuilds of a year reuse
        ' the matching record and Save updates its timestamp; with no match a new record is saved.
        Dim registoSincro As New GalmelioDal.DALIMAGENS.RegistoSincronizacao(GalmelioDal.DALIMAGENS.RegistoSincronizacao.Columns.Descricao, "Graficos Bascico - " & AnoLectivo)
        registoSincro.Descricao = "Graficos Bascico - " & AnoLectivo
        ' The timestamp is saved before the final batch below.
        registoSincro.Data = Date.Now
        registoSincro.Save()

        ' Saves what remains after the last full batch, e.g. 250 consecutive graded rows are saved
        ' as 100, 100 and then 50 here.
        DadosAvaliacoesGraficoColl.BatchSave()

    End Sub

    ''' <summary>
    ''' Returns the same rows the rebuild query reads for the year, limited to one school unless
    ''' escola is -1 (all schools). Unlike ActualizaDados, rows with
    ''' no grade in any term are kept and nothing is written.
    ''' </summary>
    Public Function DadosAno(ByVal AnoLectivo As Integer, escola As Integer) As DataTable
        ' Identical to the query in ActualizaDados apart from the optional school filter, so
        ' column or join changes need to be made in both places.
        Dim query As String = "SELECT " & Tables.Matricula & "." & Matricula.Columns.Fk_AnoNaTurma & " AS Fk_Ano, " & Tables.Turma & "." & Turma.Columns.AnoLectivo & ", " & Tables.Turma & "." & Turma.Columns.Designacao & ", " & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_Professor & ", " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & ", " & Tables.Turma & "." & Turma.Columns.Pk_Turma & ", " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & ", " & Tables.Matricula & "." & Matricula.Columns.TemInternet & ", " & Tables.Matricula & "." & Matricula.Columns.TemComputador & ", tblQuantitativaQualitativa1Periodo.Valor AS Nota1P, tblQuantitativaQualitativa2Periodo.Valor AS Nota2P, tblQuantitativaQualitativa3Periodo.Valor AS Nota3P, tblQuantitativaQualitativa1Periodo.NotaPositiva AS Nota1PPositiva, tblQuantitativaQualitativa2Periodo.NotaPositiva AS Nota2PPositiva, tblQuantitativaQualitativa3Periodo.NotaPositiva AS Nota3PPositiva, " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & ", " & Tables.Turma & "." & Turma.Columns.Fk_Escola & " "
        query &= "FROM " & Tables.Turma & " INNER JOIN "
        query &= Tables.OfertaCurricular & " INNER JOIN "
        query &= Tables.LinhaMatricula & " INNER JOIN "
        query &= Tables.LinhaMatriculaNota & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & Tables.LinhaMatriculaNota & "." & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " INNER JOIN "
        query &= Tables.OfertaTurno & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " ON "
        query &= Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Fk_OfertaCurricular & " ON " & Tables.Turma & "." & Turma.Columns.Pk_Turma & " = " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " INNER JOIN "
        query &= Tables.MatrizCurricular & " ON " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " INNER JOIN "
        query &= Tables.Matricula & " ON " & LinhaMatricula.Columns.Fk_Matricula & " = " & Tables.Matricula & "." & Matricula.Columns.Pk_Matricula & " LEFT OUTER JOIN "
        query &= Tables.OfertaProfessor & " ON " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " = " & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_OfertaTurno & " "
        query &= "INNER JOIN " & Tables.DistribuicaoCurricular & " ON " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " "
        query &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa1Periodo "
        query &= "ON tblQuantitativaQualitativa1Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa1Periodo "
        query &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa2Periodo "
        query &= "ON tblQuantitativaQualitativa2Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa2Periodo "
        query &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa3Periodo "
        query &= "ON tblQuantitativaQualitativa3Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa3Periodo "
        query &= "WHERE " & Tables.Turma & "." & Turma.Columns.AnoLectivo & " = @AnoLectivo"
        query &= " AND " & Matricula.Columns.Fk_Nivel & " IN (1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13)"
        query &= " AND " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " <> 0"
        ' Any escola value of zero or below, including -1, skips this filter and returns all
        ' schools.
        If escola > 0 Then query &= " AND " & Tables.Turma & "." & Turma.Columns.Fk_Escola & " = @Escola"

        Dim _UtilService As New GLOBAL_.UtilService

        ' The Escola parameter is always passed; when the filter above was not added the query
        ' text simply never references it.
        Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, query, SQL.Parameter("AnoLectivo", AnoLectivo), SQL.Parameter("Escola", escola))
        dt.UnNullify()

        Return dt
    End Function

End Class
End Namespace
