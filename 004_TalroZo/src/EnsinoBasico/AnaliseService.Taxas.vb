' Computes retention percentages and lists classes for fixed year ids. DaListaTurmasTaxas and
' DaAnlogoDasRetencoesPorAno each build one SQL query joining Turma, Matricula and LinhaMatricula.
' Both keep only enrolment situations 1 and 6 and can filter by school. They count rows whose
' TransitaAno is not True and turn that count into a percentage rounded to two decimals, grouped
' per class in the first and per school year in the second. The list helpers query Turma through
' the DAL query builder for a fixed Fk_Ano, and the dictionary methods reshape those lists into
' Pk_Turma to Designacao maps.
Imports InovarDal
Imports MilaLia.Avaliacoes.Model.Avaliacoes
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports SisoDb

Namespace EnsinoBasico

    Partial Public Class AnaliseService

        ''' <summary>
        ''' Retorna uma tabela com a taxa de retenção de cada turma por ano
        ''' </summary>
        ''' <param name="idAno">Pk_Ano - Para ir buscar as turmas</param>
        ''' <param name="anoLectivo">Ano Lectivo das turmas</param>
        ''' <param name="idEscola">Escola das Turmas</param>
        Function DaListaTurmasTaxas(idAno As Integer, anoLectivo As Integer, idEscola As Integer) As DataTable

            Dim turmaService As New TurmaServiceNovoLayout
            Dim estatistica As New EstatisticaService
            Dim util As New UtilService
            ' The result holds one row per class: its id, its name and its retention percentage.
            Dim dtReturn As New DataTable

            dtReturn.Columns.Add("idTurma", GetType(Integer))
            dtReturn.Columns.Add("nomeTurma", GetType(String))
            dtReturn.Columns.Add("value", GetType(Double))
            dtReturn.AcceptChanges()

            Dim dtTurmas As New DataTable

            ' An idAno of 4 merges the class lists of years 1 to 4 into one table. Any other value
            ' loads that single year only.
            If idAno = 4 Then
                Dim dt1 As DataTable = turmaService.DaListaTurmasAno(1, anoLectivo)
                Dim dt2 As DataTable = turmaService.DaListaTurmasAno(2, anoLectivo)
                Dim dt3 As DataTable = turmaService.DaListaTurmasAno(3, anoLectivo)
                Dim dt4 As DataTable = turmaService.DaListaTurmasAno(4, anoLectivo)
                dt1.Merge(dt2)
                dt1.Merge(dt3)
                dt1.Merge(dt4)
                dtTurmas = dt1
            Else
                dtTurmas = turmaService.DaListaTurmasAno(idAno, anoLectivo)
            End If

            ' These distinct Pk_Turma values limit the SQL below to the classes just loaded,
            ' through an IN list.
            Dim pkTurmas As List(Of Integer) = dtTurmas.Distinct(Of Integer)("Pk_Turma")

            Dim sql As String = String.Format("SELECT DISTINCT {0}, ", GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma)
            sql &= String.Format("{0}, ", GalmelioDal.DALENSINOBASICO.Turma.Columns.Designacao)
            sql &= String.Format("{0}, ", GalmelioDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula)
            sql &= String.Format("{0}, ", GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
            sql &= String.Format("{0} ", GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno)
            sql &= String.Format("FROM {0} ", GalmelioDal.DALENSINOBASICO.Tables.Turma)
            sql &= String.Format("JOIN {0} ON {1} = {2} ", GalmelioDal.DALENSINOBASICO.Tables.Matricula, GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma)
            sql &= String.Format("JOIN {0} ON {1} = {2} ", GalmelioDal.DALENSINOBASICO.Tables.LinhaMatricula, GalmelioDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula)
            sql &= String.Format("WHERE {0} IN {1}", GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, UtilService.BuildIN(pkTurmas, ""))
            sql &= String.Format(" AND {0}  IN (1, 6) ", GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula)
            sql &= String.Format("AND {0} = @anoLectivo ", GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo)

            ' In VB, = binds tighter than Not, so this reads (idEscola <> -1) And (idEscola <> 0).
            ' Both -1 and 0 mean no school filter. The @idEscola parameter is still passed to Q
            ' either way.
            If Not idEscola = -1 And idEscola <> 0 Then sql &= String.Format("AND {0}.{1} = @idEscola ", GalmelioDal.DALENSINOBASICO.Tables.Turma, GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Escola)

            sql &= String.Format("ORDER BY {0}", GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma)

            Dim dtTaxas As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql, MilaLia.Core.SQL.Parameter(Of Integer)("anoLectivo", anoLectivo), MilaLia.Core.SQL.Parameter(Of Integer)("idEscola", idEscola))

            ' Only classes with at least one matching enrolment row come back from the query, so a
            ' class without enrolments gets no row in the result.
            Dim pks As List(Of Integer) = dtTaxas.Distinct(Of Integer)(GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma)

            For Each pk As Integer In pks
                Dim rows As DataRow() = dtTaxas.Select(String.Format("{0} = {1}", GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, pk))
                Dim contador As Integer = 0
                ' Column index 1 is Designacao, the second column of the SELECT.
                Dim designacao As String = CType(rows(0).Item(1), String)
                For Each row As DataRow In rows
                    ' Each joined row is one enrolment line. Rows whose TransitaAno does not read
                    ' as True, with False given as the fallback, are counted as retained.
                    Dim transitou As Boolean = util.TryGetValue(row(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno), False)
                    If Not transitou Then
                        contador += 1
                    End If
                Next
                ' Using / on Integers gives a Double. For example, 3 retained out of 7 rows gives
                ' 300 / 7 = 42.857..., which rounds to 42.86. Here rows always has at least one
                ' entry, because pk was taken from dtTaxas.
                Dim value As Double = Math.Round((contador * 100) / rows.Count(), 2)
                If rows.Count() = 0 Then
                    value = 0
                End If
                dtReturn.Rows.Add(pk, designacao, value)
            Next
            Return dtReturn
        End Function

        ''' <summary>
        ''' Returns a retention percentage for each school-year name, for the classes of the given
        ''' year id, or of years 1 to 4 when idAno is 4. Every school year in the AnoLectivo table
        ''' gets an entry, even one with no data.
        ''' </summary>
        Function DaAnlogoDasRetencoesPorAno(idAno As Integer, anoLectivo As Integer, idEscola As Integer) As Dictionary(Of String, Double)

            Dim anoLectivos = New GalmelioDal.DALIDENT.AnoLectivoCollection() _
            .OrderByAsc(GalmelioDal.DALIDENT.AnoLectivo.Columns.Ano) _
            .Load().ToList()

            ' The ascending order by Ano sets the order in which keys are added to the dictionary.
            Dim pkAnoLectivo = anoLectivos.Distinct(Of Integer)(GalmelioDal.DALIDENT.AnoLectivo.Columns.Ano)

            Dim util As New UtilService()

            Dim idAnos As String = ""
            ' idAnos is built from an Integer, so only digits, commas and parentheses go into the
            ' SQL text.
            Select Case idAno
                Case 4
                    idAnos = "(1, 2, 3, 4)"
                Case Else
                    idAnos = "(" & idAno & ")"
            End Select

            Dim utilAux As New UtilService

            Dim sql As String = String.Format("SELECT DISTINCT {0}, ", GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma)
            sql &= String.Format("{0}, ", GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo)
            sql &= String.Format("{0}, ", GalmelioDal.DALENSINOBASICO.Turma.Columns.Designacao)
            sql &= String.Format("{0}, ", GalmelioDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula)
            sql &= String.Format("{0}, ", GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
            sql &= String.Format("{0} ", GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno)
            sql &= String.Format("FROM {0} ", GalmelioDal.DALENSINOBASICO.Tables.Turma)
            sql &= String.Format("JOIN {0} ON {1} = {2} ", GalmelioDal.DALENSINOBASICO.Tables.Matricula, GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma)
            sql &= String.Format("JOIN {0} ON {1} = {2} ", GalmelioDal.DALENSINOBASICO.Tables.LinhaMatricula, GalmelioDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula)
            ' Unlike DaListaTurmasTaxas, classes are chosen by Fk_Ano instead of a preloaded list.
            ' There is no school-year condition, so the query spans all years and the loop below
            ' splits them.
            sql &= String.Format("WHERE {0} IN {1} AND {2} IN (1, 6) ", GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Ano, idAnos, GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula)

            If Not idEscola = -1 And idEscola <> 0 Then sql &= String.Format("AND {0}.{1} = @idEscola ", GalmelioDal.DALENSINOBASICO.Tables.Turma, GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Escola)

            sql &= String.Format("ORDER BY {0}", GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma)
            ' Only @idEscola is bound. The grouping by school year happens in memory on the
            ' returned table.
            Dim dtReturn As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql, MilaLia.Core.SQL.Parameter(Of Integer)("idEscola", idEscola))
            Dim dicionario As New Dictionary(Of String, Double)

            For Each ano As Integer In pkAnoLectivo
                Dim contador As Integer = 0
                ' A school year with no classes or enrolments gives an empty array here.
                Dim rows As DataRow() = dtReturn.Select(String.Format("{0} = {1}", GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo, ano))
                For Each row As DataRow In rows
                    Dim transitou As Boolean = util.TryGetValue(row(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno), False)
                    If Not transitou Then
                        contador += 1
                    End If
                Next
                ' For an empty array this is 0 / 0, which with Double division gives NaN instead
                ' of throwing. The check below then replaces it with 0. For example, 4 retained
                ' out of 50 rows gives 8.
                Dim value As Double = Math.Round((contador * 100) / rows.Count(), 2)

                If rows.Count() = 0 Then
                    value = 0
                End If

                ' Find always matches, because ano came from the same list. If two years share an
                ' AnoLectivoX name, the later one overwrites the earlier value.
                Dim name = anoLectivos.Find(Function(b) b.Ano = ano).AnoLectivoX
                dicionario(name) = value
            Next

            Return dicionario
        End Function

        ''' <summary>
        ''' Funçao que vai buscar as turmas do 3 º ciclo - No caso do 9ºAno 
        ''' </summary>
        Function DaListaTurmas9Ano(anoLectivo As Integer, idEscola As Integer) As List(Of GalmelioDal.DALENSINOBASICO.Turma)

            Dim collTurmas As GalmelioDal.DALENSINOBASICO.TurmaCollection

            ' The year id is fixed at 13, and the school year must equal anoLectivo.
            Dim q = GalmelioDal.DALENSINOBASICO.DB.Select() _
            .From(GalmelioDal.DALENSINOBASICO.Turma.Schema) _
            .Where(GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(13)

            ' The school filter is skipped only for -1. A 0 is applied as a real school id, unlike
            ' the SQL-based methods, which treat 0 as no filter.
            If Not idEscola = -1 Then
                q.And(GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Escola).IsEqualTo(idEscola)
            End If

            collTurmas = q.ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.TurmaCollection)()

            Return collTurmas.GetList()
        End Function

        ''' <summary>
        ''' Retorna um dicionário KeyValue com o nome e o Pk_Turma 
        ''' </summary>
        Function DaDicTurmas6Ano(anoLectivo As Integer, idEscola As Integer) As Dictionary(Of Integer, String)
            ' Uses indexer assignment instead of Add, so a repeated Pk_Turma overwrites its entry
            ' rather than throwing. The school rule comes from DaListaTurmas6Ano.
            Dim dictTurmas As New Dictionary(Of Integer, String)
            For Each t As GalmelioDal.DALENSINOBASICO.Turma In DaListaTurmas6Ano(anoLectivo, idEscola)
                dictTurmas(t.Pk_Turma) = t.Designacao
            Next
            Return dictTurmas
        End Function

        ''' <summary>
        ''' Retorna um dicionário (Pk_Turma, Designação da turma) para o 9ºAno
        ''' </summary>
        Function DaDicTurmas9Ano(anoLectivo As Integer, idEscola As Integer) As Dictionary(Of Integer, String)
            ' Same shape as DaDicTurmas6Ano, fed by DaListaTurmas9Ano. The last designation wins
            ' for any repeated key.
            Dim dictTurmas As New Dictionary(Of Integer, String)
            For Each t As GalmelioDal.DALENSINOBASICO.Turma In DaListaTurmas9Ano(anoLectivo, idEscola)
                dictTurmas(t.Pk_Turma) = t.Designacao
            Next
            Return dictTurmas
        End Function

        ''' <summary>
        ''' Retorna uma Lista de turmas para o 6ºAno
        ''' </summary>
        Function DaListaTurmas6Ano(anoLectivo As Integer, idEscola As Integer) As List(Of GalmelioDal.DALENSINOBASICO.Turma)
            ' This is the same query as DaListaTurmas9Ano, except that Fk_Ano is 10 here. It has
            ' the same rule of ignoring the school only for -1.
            Dim idAno As Integer = 10
            Dim collTurmas As GalmelioDal.DALENSINOBASICO.TurmaCollection

            Dim q = GalmelioDal.DALENSINOBASICO.DB.Select() _
            .From(GalmelioDal.DALENSINOBASICO.Turma.Schema) _
            .Where(GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(idAno)

            If Not idEscola = -1 Then
                q.And(GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Escola).IsEqualTo(idEscola)
            End If

            collTurmas = q.ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.TurmaCollection)()

            Return collTurmas.GetList()
        End Function

    End Class
End Namespace
