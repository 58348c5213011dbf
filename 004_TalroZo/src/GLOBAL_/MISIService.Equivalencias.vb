' Builds the subject-equivalence data behind the MISI export for classes (turmas). One method
' finds the classes whose enrolled students are marked for export but whose curricular offers all
' map to per-class MISI subject rows flagged not to export. The other two methods return one
' equivalence DTO per subject of a class. They first call the Cria/Apaga routine so the per-class
' MISI table matches the current MISI subject list, then read that table and merge it with the
' class's curricular offers. The merge depends on the application (AppItem): each one reads its
' own data layer and its own join path.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace GLOBAL_
Partial Public Class MISIService

    ''' <summary>
    ''' Returns a DTO for each class in the school and year that the query selects. The HAVING
    ''' clause compares the number of distinct non-exported MISI rows with the class's total number
    ''' of curricular offers from the derived table DT. For example, a class with 5 offers qualifies
    ''' only when 5 distinct MISI rows with ExportarParaMISI = 0 join to it. A class with 4 such
    ''' rows is left out. Only enrolments with ExportaAlunoMISI = 1 take part, so a class with no
    ''' exportable student never appears.
    ''' </summary>
    Public Function DaListaTurmasComAlunosSemDisciplinasParaExportar(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As List(Of DALDTOs.DTOTurmas)
        Dim ListaDevolver As New List(Of DALDTOs.DTOTurmas)
        Dim ListaTurmasSemDisciplinas As New List(Of Integer)
        Dim oIdent As New UtilService
        Dim dt As DataTable = SQL.Q([Shared].BdItem.Galmelio, "select PK_Turma, FK_Escola, Designacao, FK_Ano, FK_Gestor" +
                                " from M_Turma T" +
                                " join M_Matricula on PK_Turma = FK_Turma" +
                                " join M_LinhaMatricula on PK_Matricula = FK_Matricula" +
                                " join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno" +
                                " join M_OfertaCurricular c on FK_OfertaCurricular = PK_OfertaCurricular" +
                                " join C_MatrizCurricular on c.FK_MatrizCurricular = PK_MatrizCurricular" +
                                " join D_DisciplinaTurmaMISI m on m.FK_MatrizCurricular = c.FK_MatrizCurricular and PK_Turma = m.FK_Turma" +
                                " join (select Fk_Turma, count(pk_ofertacurricular) Totalis from M_OfertaCurricular group by Fk_Turma) as DT on DT.FK_Turma = Pk_Turma" +
                                " where AnoLectivo = @AnoLectivo and T.FK_Escola = @IDEscola and M_Matricula.ExportaAlunoMISI = 1 and m.ExportarParaMISI = 0" +
                                " group by PK_Turma, FK_Escola, Designacao, FK_Ano, FK_Gestor, DT.Totalis" +
                                " having count(distinct m.PK_DisciplinaTurmaMISI) = DT.Totalis", SQL.Parameter("AnoLectivo", AnoLectivo), SQL.Parameter("IDEscola", IDEscola))

        ' Year names are fetched once, for the distinct FK_Ano values of the result, and then
        ' looked up per row. This avoids one lookup per class.
        Dim nomeAnoEscola = oIdent.DaListaNomeAnoEscolar(dt.Distinct(Turma.Columns.Fk_Ano))

        For Each dr As DataRow In dt.Rows
            ' A new school object is built for each row only to get the school name, so a school
            ' that several classes share is loaded once per class.
            Dim a = New DALIDENT.EscolasAgrupamento(CInt(dr("FK_Escola")))

            Dim nomeAno = nomeAnoEscola(CInt(dr(Turma.Columns.Fk_Ano)))
            Dim designacao As String
            Dim cur As Integer = 0
            ' The designation passed to the DTO is the year's abbreviated class name, not the
            ' class's own Designacao column, which goes in a separate argument.
            designacao = nomeAno.NomeAbreviadoParaTurma

            ' Every field beyond the names and ids is filled with fixed values: True, zeros and
            ' empty strings, with cur always 0. This method therefore never fills the counters or
            ' text fields the DTO carries.
            ListaDevolver.Add(New DALDTOs.DTOTurmas(CInt(dr("PK_Turma")), CInt(dr("FK_Ano")), CInt(dr("FK_Escola")), CStr(dr("Designacao")), nomeAno.Designacao, designacao,
                                        a.NomeEscola, True, 0, "", cur, 0, 0, "", "", AnoLectivo))
        Next

        Return ListaDevolver
    End Function

    ''' <summary>
    ''' Refreshes the per-class MISI rows for the class and then reads them back joined to the
    ''' curricular matrix and the subject. The result is sorted by the subject's full name.
    ''' </summary>
    Public Function DaTabelaEquivalenciaDisciplinasMISI(ByVal IDTurma As Integer, ByVal User As String) As List(Of DALDTOs.DTOEquivalenciaDisciplinasMISI)
        ' The whole MISI subject list is loaded into memory and passed on, because the refresh
        ' routine compares it with the class's rows.
        Dim a = DaListaDisciplinasMISI_Collection().Load().GetList()
        'Está a ser verificado a pertinência do Cod_Misi p/ esta turma.
        CriaApagaRegistosTabelaDisciplinasTurmaMISI(IDTurma, a, User)

        ' Every selected column is grouped and none is aggregated, so the GROUP BY only removes
        ' duplicate rows that the joins produce. The filter keeps rows whose AppItem equals 2. If
        ' a column is added without its own GroupBy aggregate, the grouping would break.
        Return DB.Select(New SubSonic.Aggregate(DisciplinaTurmaMISI.Pk_DisciplinaTurmaMISIColumn, "PK_DisciplinaTurmaMISI", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(DisciplinaTurmaMISI.Fk_TurmaColumn, "FK_Turma", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "PK_Disciplina", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(DisciplinaTurmaMISI.CodigoMISIColumn, "Cod_Misi", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(DisciplinaTurmaMISI.ParametroDisciplinaMISIColumn, "ParametroDisciplina", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(DisciplinaTurmaMISI.Fk_MatrizCurricularColumn, "FK_MatrizCurricular", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "FK_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(DisciplinaTurmaMISI.ExportarParaMISIColumn, "ExportarDisciplina_MISI", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(DisciplinaTurmaMISI.PodeMexerCodMISIColumn, AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "Pk_MatrizCurricular", AggregateFunction.GroupBy),
                         New SubSonic.Aggregate(DisciplinaTurmaMISI.AppItemColumn, "AppItem", AggregateFunction.GroupBy)).From(MatrizCurricular.Schema).
                InnerJoin(DisciplinaTurmaMISI.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                Where(DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(IDTurma).And(DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo(2).
                OrderAsc(Disciplina.Columns.NomeExtenso).
                ExecuteTypedList(Of DALDTOs.DTOEquivalenciaDisciplinasMISI)()

    End Function

    ''' <summary>
    ''' Builds the equivalence list for one class under the given application. EFA and any value not
    ''' handled return an empty list. Galmelio and Profissional first run their own refresh routine,
    ''' while Recorrente reads the stored rows without a refresh. Each DTO takes the stored MISI row
    ''' that matches the matrix entry, or a blank row when none matches. This way every offered
    ''' subject appears even before a MISI code exists for it.
    ''' </summary>
    Public Function DaTabelaEquivalenciaDisciplinasMISI(ByVal idTurma As Integer, ByVal app As [Shared].AppItem, ByVal User As String) As List(Of DALDTOs.DTOEquivalenciaDisciplinasMISI)
        Dim dtReturn = New List(Of DALDTOs.DTOEquivalenciaDisciplinasMISI)

        ' The list is loaded even when app takes no refresh branch below (Recorrente, EFA), and in
        ' that case it goes unused.
        Dim a = DaListaDisciplinasMISI_Collection().Load().GetList()

        If app = [Shared].AppItem.Galmelio Then
            CriaApagaRegistosTabelaDisciplinasTurmaMISI(idTurma, a, User)
        ElseIf app = [Shared].AppItem.Profissional Then
            CriaApagaRegistosTabelaDisciplinasTurmaMISI_Profissional(idTurma, a, User)
        End If

        'Distrução da lógica anterior - a partir deste momento considera o Nível.
        Dim rvdMISICol = DB.Select().From(DALENSINOBASICO.Tables.DisciplinaTurmaMISI).
                        Where(DisciplinaTurmaMISI.Columns.Fk_Turma).IsEqualTo(idTurma).
                        And(DisciplinaTurmaMISI.Columns.AppItem).IsEqualTo(CInt(app)).
                        ExecuteAsCollection(Of DisciplinaTurmaMISICollection)()

        ' For Galmelio the output is a cross product of the class's curricular offers and the
        ' distinct teaching levels of its enrolled students. For example, 3 offers and levels {1,
        ' 2} yield 6 DTOs. A class with no enrolments has an empty level list, so the inner loop
        ' never runs and the result is empty.
        If app = [Shared].AppItem.Galmelio Then
            'Galmelio
            Dim dtDadosAInserir As DataTable = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular,
                                                         Disciplina.Columns.Pk_Disciplina,
                                                         Disciplina.Columns.NomeExtenso,
                                                         MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).
                From(DALENSINOBASICO.Tables.OfertaCurricular).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                Where(OfertaCurricular.Columns.Fk_Turma).
                IsEqualTo(idTurma).ExecuteDataSet.Tables(0)

            'Para verificar se a turma tem alunos de 2 ou mais níveis de ensino distintos.
            Dim strSql As String = DB.Select(Matricula.Columns.Fk_Nivel). _
            From(DALENSINOBASICO.Tables.Matricula). _
            InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn). _
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn). _
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement
            ' The built statement carries no WHERE clause, so the class filter is appended as
            ' text. idTurma is an Integer, so only a number is concatenated.
            strSql = strSql & " where " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & idTurma
            ' The level query result is reduced to distinct integer values. Its count decides
            ' below whether the level takes part in matching.
            Dim dt As List(Of Integer) = SQL.Q([Shared].BdItem.Galmelio, strSql).Distinct()

            ' The four values read from the offer row do not change with the level, yet they are
            ' recomputed on each inner iteration.
            For Each dr As DataRow In dtDadosAInserir.Rows
                For Each dr1 In dt
                    Dim FK_MAtrizCurricular As Integer = DataRows.Try(dr, MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                    Dim FK_GrupoOpcaoDisciplinar As Integer = DataRows.Try(dr, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                    Dim PK_Disciplina As Integer = DataRows.Try(dr, Disciplina.Columns.Pk_Disciplina, 0)
                    Dim NomeExtenso As String = DataRows.Try(dr, Disciplina.Columns.NomeExtenso)

                    Dim dtReturnEl = New DALDTOs.DTOEquivalenciaDisciplinasMISI
                    Dim drRecolhidos As DisciplinaTurmaMISI = Nothing
                    ' With more than one level, a stored row is looked for first with the exact
                    ' level. If none exists, a row stored with level 0 serves as a template. A
                    ' blank row is used last.
                    If dt.Count > 1 Then
                        'Temos de verificar o Nível de Ensino
                        drRecolhidos = rvdMISICol.FirstOrDefault(Function(x) x.Fk_MatrizCurricular = FK_MAtrizCurricular AndAlso x.Fk_Nivel = dr1)
                        If drRecolhidos Is Nothing Then
                            'Ainda não existe, vamos ver o Nível = 0
                            drRecolhidos = rvdMISICol.FirstOrDefault(Function(x) x.Fk_MatrizCurricular = FK_MAtrizCurricular AndAlso x.Fk_Nivel = 0)
                            If drRecolhidos Is Nothing Then
                                'Não existe nada
                                drRecolhidos = New DisciplinaTurmaMISI
                            End If
                            ' When the match did not have the exact level, the DTO gets key 0, so
                            ' the caller treats it as not yet stored for this level. The code,
                            ' MISI parameter and export flag still come from the level-0 row if
                            ' one existed. The assignment sets the key on the object held in
                            ' rvdMISICol, so later lookups in this call see key 0 on that row.
                            drRecolhidos.Pk_DisciplinaTurmaMISI = 0
                        End If
                        ' The DTO keeps the real level only in the multi-level case. That is how
                        ' rows for the same matrix entry are told apart.
                        dtReturnEl.FK_Nivel = dr1
                    Else
                        'Só há 1 Nível
                        drRecolhidos = rvdMISICol.FirstOrDefault(Function(x) x.Fk_MatrizCurricular = FK_MAtrizCurricular)
                        If drRecolhidos Is Nothing Then
                            'Não existe nada
                            drRecolhidos = New DisciplinaTurmaMISI
                        End If
                        dtReturnEl.FK_Nivel = 0
                    End If

                    ' Every field not read from the offer row comes from drRecolhidos, which may
                    ' be a freshly created, unsaved entity carrying its default values.
                    dtReturnEl.PK_DisciplinaTurmaMISI = drRecolhidos.Pk_DisciplinaTurmaMISI
                    dtReturnEl.FK_Turma = idTurma
                    dtReturnEl.PK_Disciplina = PK_Disciplina
                    dtReturnEl.NomeExtenso = NomeExtenso
                    dtReturnEl.Cod_Misi = drRecolhidos.CodigoMISI
                    dtReturnEl.ParametroDisciplina = drRecolhidos.ParametroDisciplinaMISI
                    dtReturnEl.FK_MatrizCurricular = FK_MAtrizCurricular
                    dtReturnEl.FK_GrupoOpcaoDisciplinar = FK_GrupoOpcaoDisciplinar
                    dtReturnEl.ExportarDisciplina_MISI = drRecolhidos.ExportarParaMISI
                    dtReturnEl.Igefe = drRecolhidos.Igefe
                    dtReturnEl.AppItem = app

                    dtReturn.Add(dtReturnEl)
                Next
            Next
        ElseIf app = [Shared].AppItem.Profissional Then
            'Profissional
            Dim dtDadosAInserir As DataTable = BriteRix.DAL.DB.Select(BriteRix.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular,
                                                             BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                             BriteRix.DAL.Disciplina.Columns.Pk_Disciplina,
                                                             BriteRix.DAL.Disciplina.Columns.Cod_Misi,
                                                             BriteRix.DAL.Disciplina.Columns.NomeExtenso).
                From(BriteRix.DAL.Tables.OfertaCurricular).
                InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn).
                Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).
                IsEqualTo(idTurma).
                And(BriteRix.DAL.OfertaCurricular.CargaHorariaColumn.QualifiedName).IsNotEqualTo(0).
                ExecuteDataSet.Tables(0)

            For Each dr As DataRow In dtDadosAInserir.Rows
                Dim FK_MAtrizCurricular As Integer = DataRows.Try(dr, BriteRix.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                Dim FK_GrupoOpcaoDisciplinar As Integer = DataRows.Try(dr, BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim PK_Disciplina As Integer = DataRows.Try(dr, BriteRix.DAL.Disciplina.Columns.Pk_Disciplina, 0)
                Dim NomeExtenso As String = DataRows.Try(dr, BriteRix.DAL.Disciplina.Columns.NomeExtenso)
                'Buscar a disciplina (ja garantido que o codigo esta tudo dentro do proprio dataRow do dtDadosAInserir
                Dim drRecolhidos As DisciplinaTurmaMISI = rvdMISICol.FirstOrDefault(Function(x) x.Fk_MatrizCurricular = FK_MAtrizCurricular)
                If drRecolhidos Is Nothing Then
                    'Não existe nada
                    drRecolhidos = New DisciplinaTurmaMISI
                    ' When no stored row exists, the MISI code is seeded from the subject's own
                    ' Cod_Misi, defaulting to 0 when that is missing. The key stays unassigned, so
                    ' the DTO is marked as not stored.
                    drRecolhidos.CodigoMISI = DataRows.Try(dr, BriteRix.DAL.Disciplina.Columns.Cod_Misi, 0)
                End If

                Dim dtReturnEl = New DALDTOs.DTOEquivalenciaDisciplinasMISI
                dtReturnEl.PK_DisciplinaTurmaMISI = drRecolhidos.Pk_DisciplinaTurmaMISI
                dtReturnEl.FK_Turma = idTurma
                dtReturnEl.PK_Disciplina = PK_Disciplina
                dtReturnEl.NomeExtenso = NomeExtenso
                dtReturnEl.Cod_Misi = drRecolhidos.CodigoMISI
                dtReturnEl.ParametroDisciplina = drRecolhidos.ParametroDisciplinaMISI
                dtReturnEl.FK_MatrizCurricular = FK_MAtrizCurricular
                dtReturnEl.FK_GrupoOpcaoDisciplinar = FK_GrupoOpcaoDisciplinar
                dtReturnEl.ExportarDisciplina_MISI = drRecolhidos.ExportarParaMISI
                dtReturnEl.Igefe = drRecolhidos.Igefe
                dtReturnEl.AppItem = app

                dtReturn.Add(dtReturnEl)
            Next
        ElseIf app = [Shared].AppItem.Recorrente Then
            'Recorrente
            Dim dtDadosAInserir As DataTable = GalmelioRecorrenteDAL.DAL.DB.Select(GalmelioRecorrenteDAL.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular,
                                                             GalmelioRecorrenteDAL.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                             GalmelioRecorrenteDAL.DAL.Disciplina.Columns.Pk_Disciplina,
                                                             GalmelioRecorrenteDAL.DAL.Disciplina.Columns.Cod_Misi,
                                                             GalmelioRecorrenteDAL.DAL.Disciplina.Columns.NomeExtenso).
                From(GalmelioRecorrenteDAL.DAL.Tables.OfertaCurricular).
                InnerJoin(GalmelioRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, GalmelioRecorrenteDAL.DAL.OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(GalmelioRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn, GalmelioRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn).
                Where(GalmelioRecorrenteDAL.DAL.OfertaCurricular.Columns.Fk_Turma).
                IsEqualTo(idTurma).
                And(GalmelioRecorrenteDAL.DAL.OfertaCurricular.CargaHorariaColumn.QualifiedName).IsNotEqualTo(0).
                ExecuteDataSet.Tables(0)

            ' Each offer row produces exactly one DTO here, so the result has as many entries as
            ' the filtered offers.
            For Each dr As DataRow In dtDadosAInserir.Rows
                Dim FK_MAtrizCurricular As Integer = DataRows.Try(dr, GalmelioRecorrenteDAL.DAL.MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                Dim FK_GrupoOpcaoDisciplinar As Integer = DataRows.Try(dr, GalmelioRecorrenteDAL.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim PK_Disciplina As Integer = DataRows.Try(dr, GalmelioRecorrenteDAL.DAL.Disciplina.Columns.Pk_Disciplina, 0)
                Dim NomeExtenso As String = DataRows.Try(dr, GalmelioRecorrenteDAL.DAL.Disciplina.Columns.NomeExtenso)
                'Buscar a disciplina (ja garantido que o codigo esta tudo dentro do proprio dataRow do dtDadosAInserir
                Dim drRecolhidos As DisciplinaTurmaMISI = rvdMISICol.FirstOrDefault(Function(x) x.Fk_MatrizCurricular = FK_MAtrizCurricular)
                If drRecolhidos Is Nothing Then
                    'Não existe nada
                    drRecolhidos = New DisciplinaTurmaMISI
                    ' A new entity takes its default MISI code from the Recorrente subject record.
                    ' Existing stored rows keep their own code.
                    drRecolhidos.CodigoMISI = DataRows.Try(dr, GalmelioRecorrenteDAL.DAL.Disciplina.Columns.Cod_Misi, 0)
                End If

                Dim dtReturnEl = New DALDTOs.DTOEquivalenciaDisciplinasMISI
                dtReturnEl.PK_DisciplinaTurmaMISI = drRecolhidos.Pk_DisciplinaTurmaMISI
                dtReturnEl.FK_Turma = idTurma
                dtReturnEl.PK_Disciplina = PK_Disciplina
                dtReturnEl.NomeExtenso = NomeExtenso
                dtReturnEl.Cod_Misi = drRecolhidos.CodigoMISI
                dtReturnEl.ParametroDisciplina = drRecolhidos.ParametroDisciplinaMISI
                dtReturnEl.FK_MatrizCurricular = FK_MAtrizCurricular
                dtReturnEl.FK_GrupoOpcaoDisciplinar = FK_GrupoOpcaoDisciplinar
                dtReturnEl.ExportarDisciplina_MISI = drRecolhidos.ExportarParaMISI
                dtReturnEl.Igefe = drRecolhidos.Igefe
                dtReturnEl.AppItem = app

                dtReturn.Add(dtReturnEl)
            Next
        ElseIf app = [Shared].AppItem.EFA Then
            'EFA não tem disciplina no DCF
        End If

        ' The list keeps the order in which the offer rows were read. Unlike the two-argument
        ' overload, it is not sorted by subject name.
        Return dtReturn
    End Function

End Class
End Namespace
