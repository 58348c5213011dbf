' Builds the rows of a per-discipline assessment grid as DTOAlunoNotasFaltasDisciplina objects.
' GetAlunos makes one row per student of a class in one discipline, and GetDisciplinas makes one
' row per discipline that a single enrollment attends. Both assemble SQL with the query builder,
' append raw filter text with named parameters, and run it on the basic-education connection.
' Situation ids gathered from the results are turned into one lookup dictionary, and each row
' resolves its situation texts from it through GetAbreviaturaEDescricaoSituacao. Missing dates
' come back as 1 January 1900 and are shown as an empty string.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.MODELS.EnsinoBasico.DTO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoBasico

Namespace Semestres
Partial Public Class AvaliacaoService

    ''' <summary>
    ''' Returns one DTO per grouped result row for the class, discipline and optional-group
    ''' combination. Process number and name come from one batched lookup over all student ids, and
    ''' exam results come from ExamesService for each student. A student can appear more than once
    ''' if their rows differ in any grouped column, such as the shift offer or the enrollment line.
    ''' </summary>
    Private Shared Function GetAlunos(ByVal pkTurma As Integer, ByVal pkDisciplina As Integer, ByVal pksOfertaTurno As IEnumerable(Of Integer), ByVal pkGrupoOpcaoDisciplinar As Integer) As List(Of DTOAlunoNotasFaltasDisciplina)
        Dim res As New List(Of DTOAlunoNotasFaltasDisciplina)
        ' Ids of zero or less are dropped, and duplicates are kept. When nothing remains, the
        ' query is not limited by shift offer, so an empty or all-zero list means every offer.
        Dim distinctOffers = pksOfertaTurno.Where(Function(x) x > 0)

        ' Every selected column except Fk_TipoAvaliacao is grouped. That one takes the maximum, so
        ' several distribution rows for one matrix give a single assessment type per group.
        ' Several columns are grouped under an empty alias, and the HAVING clause below filters on
        ' grouped columns such as class, discipline and shift offer.
        Dim sqlText As String = DB.Select(Matricula.Fk_AlunoColumn.Group("Fk_Aluno"),
                                DistribuicaoCurricular.Fk_TipoAvaliacaoColumn.Max("Fk_TipoAvaliacao"),
                                LinhaMatricula.Pk_LinhaMatriculaColumn.Group("Pk_LinhaMatricula"),
                                LinhaMatricula.TransitaAnoColumn.Group("TransitaAno"),
                                LinhaMatricula.Fk_MatriculaColumn.Group("Fk_Matricula"),
                                LinhaMatricula.Fk_OfertaTurnoColumn.Group(""),
                                Matricula.NumeroOrdemTurmaColumn.Group("NumeroOrdemTurma"),
                                LinhaMatricula.Fk_SituacaoMatriculaColumn.Group("Fk_SituacaoMatricula"),
                                Turma.Pk_TurmaColumn.Group(""),
                                Turma.AnoLectivoColumn.Group("AnoLectivo"),
                                MatrizCurricular.Fk_DisciplinaColumn.Group(""),
                                MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"),
                                OfertaTurno.Pk_OfertaTurnoColumn.Group(""),
                                Matricula.Fk_SituacaoDaMatriculaColumn.Group(""),
                                DistribuicaoCurricular.Fk_AnoColumn.Group(""),
                                Matricula.Fk_SituacaoDaMatriculaColumn.Group("Fk_SituacaoDaMatricula"),
                                Matricula.Fk_NivelColumn.Group("FK_Nivel"),
                                Matricula.DataMatriculaColumn.Group("DataMatricula"),
                                Matricula.DataSituacaoDaMatriculaColumn.[Group]("DataSituacao"),
                                Matricula.AlunoComNEEColumn.Group("NEE"),
                                Matricula.AlunoPIEFColumn.Group("PIEF"),
                                Matricula.CurriculoAlternativoColumn.Group("CurriculoAlternativo"),
                                Matricula.CeiColumn.Group("CEI"),
                                Matricula.AdmitidoExameCasosEspeciaisColumn.[Group]("AdmitidoExameCasosEspeciais")).From(Matricula.Schema) _
                               .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                               .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                               .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                               .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                               .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                               .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                               .BuildSqlStatement

        ' The filters run after grouping through HAVING, which works because each filtered column
        ' is among the grouped ones. Class, discipline and group are bound as parameters.
        sqlText &= " HAVING " & Turma.Columns.Pk_Turma & " = @pkTurma AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar "

        ' Enrollment lines in situation 5 are excluded. Only distribution rows whose year equals
        ' the level recorded on the enrollment are kept.
        sqlText &= "AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 " &
               "AND " & Matricula.Columns.Fk_Nivel & " = " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName

        ' The offer ids are inlined through BuildIN rather than bound as parameters.
        If distinctOffers.Count > 0 Then sqlText &= " AND " & LinhaMatricula.Columns.Fk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(distinctOffers, "")

        Dim dt As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkDisciplina", pkDisciplina), SQL.Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar))
        ' Identification data for all distinct students in the result is fetched in one call,
        ' keyed by student id, instead of one query per row.
        Dim dicIdent = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(dt, "Fk_Aluno"))
        ' The dictionary covers both the line situation ids and the enrollment situation ids,
        ' because each row resolves both.
        Dim dicSituacao = EnsinoBasico.UtilService.HashSituacao(DataTables.Distinct(dt, "Fk_SituacaoMatricula").Concat(DataTables.Distinct(dt, "Fk_SituacaoDaMatricula")))
        ' One ExamesService instance is reused for every row in the loop.
        Dim expService As New ExamesService

        For Each row As DataRow In dt.Rows
            '@@@@@@@@@@@@@@@@@@@@@@@@@@@
            '@@@@@@ Obter PROCESSO @@@@@@
            '@@@@@@@@@@@@@@@@@@@@@@@@@@@
            Dim Processo As Integer = 0
            Dim NomeAluno As String = ""
            Dim idAluno = DataRows.Try(row, "Fk_Aluno", 0)
            ' A student missing from the dictionary keeps process 0 and an empty name instead of
            ' failing.
            If dicIdent.ContainsKey(idAluno) Then
                Dim ident = dicIdent.Item(idAluno)
                Processo = ident.NumeroProcesso
                NomeAluno = ident.Nome
            End If

            '@@@@@@@@@@@@@@@@@@@@@@@@@@
            '@@@@@@ OBTER SITUACAO @@@@@@
            '@@@@@@@@@@@@@@@@@@@@@@@@@@@
            Dim pkSituMatricula As Integer = DataRows.Try(row, "Fk_SituacaoDaMatricula", 1)
            ' The enrollment situation defaults to 1 when absent, and so does the line situation
            ' below. Each one is resolved to its pair of texts from dicSituacao.
            Dim toGet = GetAbreviaturaEDescricaoSituacao(pkSituMatricula, dicSituacao)
            Dim LinhaMatricula = DataRows.Try(row, "Fk_SituacaoMatricula", 1)
            Dim desLinhaMatricula = GetAbreviaturaEDescricaoSituacao(LinhaMatricula, dicSituacao)
            Dim DataSituacao = DataRows.Try(Of Date)(row, "DataSituacao", New Date(1900, 1, 1))
            ' When both the line and the enrollment are in situation 1, the enrollment date is
            ' shown instead of the situation date.
            If LinhaMatricula = 1 And pkSituMatricula = 1 Then
                DataSituacao = DataRows.Try(Of Date)(row, "DataMatricula", New Date(1900, 1, 1))
            End If
            ' An enrollment situation other than 1, 6 or 8 overrides the line's own situation. For
            ' example, an enrollment in situation 3 with a line in situation 1 reports 3 for both,
            ' and the line texts are looked up again for the new id.
            If Not Lists.IsIn(pkSituMatricula, 1, 6, 8) Then

                LinhaMatricula = pkSituMatricula
                desLinhaMatricula = GetAbreviaturaEDescricaoSituacao(LinhaMatricula, dicSituacao)
            End If

            ' Situation 3 is also marked in the name itself, so a name X becomes "X (TR)".
            If pkSituMatricula = 3 Then NomeAluno &= " (TR)"

            ' The tuple holds two strings, passed to the DTO as Pf and Em, and a Boolean used as
            ' its score flag. The school year comes from the row and is 0 when missing.
            Dim Scores = expService.GetScores(idAluno, pkDisciplina, DataRows.Try(row, "AnoLectivo", 0), 1)

            Dim Pf As String = Scores.Item1
            Dim Em As String = Scores.Item2
            Dim Score As Boolean = Scores.Item3
            ' The exam-or-assessment key is fixed at 0. The line situation, possibly overridden
            ' above, comes before the enrollment situation, and each is followed by its two texts
            ' with Item2 before Item1.
            Dim Data As New DTOAlunoNotasFaltasDisciplina(pkDisciplina, pkGrupoOpcaoDisciplinar, 0, DataRows.Try(row, "Fk_Aluno", 0), DataRows.Try(row, "FK_Matricula", 0),
                                              DataRows.Try(row, "Pk_LinhaMatricula", 0), DataRows.Try(row, "TransitaAno", False), DataRows.Try(row, "PIEF", False), DataRows.Try(row, "NEE", False),
                                        DataRows.Try(row, "CEI", False), DataRows.Try(row, "CurriculoAlternativo", False),
                                              DataRows.Try(row, "Fk_TipoAvaliacao", 0), DataRows.Try(row, "FK_Nivel", 0),
                                              LinhaMatricula, desLinhaMatricula.Item2, desLinhaMatricula.Item1,
                                              pkSituMatricula, toGet.Item2, toGet.Item1,
                                              Pf, Em, Score, DataRows.Try(row, "AdmitidoExameCasosEspeciais", False))
            ' The date is shown as zero-padded day-month-year, or as empty for the 1900 default.
            Data.Data = If(DataSituacao.Year = 1900, "", DataSituacao.To_ddmmyyyy_ZeroPadded)
            Data.Ordem = DataRows.Try(row, "NumeroOrdemTurma", 0)
            Data.Processo = Processo
            Data.Aluno = NomeAluno

            res.Add(Data)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Returns one DTO per curricular discipline of the enrollment in the class, ordered by
    ''' curriculum matrix order. When comEnsinoArticulado is set, one DTO per curricular addition
    ''' the student has in that class is appended after them. The PIEF, NEE, CEI,
    ''' alternative-curriculum, level and special-exam flags come from the loaded Matricula, not
    ''' from the query rows.
    ''' </summary>
    Public Shared Function GetDisciplinas(ByVal idAluno As Integer, ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal anoLectivo As Integer, comEnsinoArticulado As Boolean, Optional verificarSituacao As Boolean = True) As List(Of DTOAlunoNotasFaltasDisciplina)
        Dim res As New List(Of DTOAlunoNotasFaltasDisciplina)
        ' The enrollment is loaded by key. Its situation is used for every row and is also added
        ' to the situation lookup.
        Dim mat As New Matricula(pkMatricula)
        '@@@@@@@@@@@@@@@@@@@@@@
        '@@@@@@ DISCIPLINAS @@@@@@
        '@@@@@@@@@@@@@@@@@@@@@@

        Dim sqlText = DB.Select("DISTINCT " & DistribuicaoCurricular.Fk_TipoAvaliacaoColumn.QualifiedName,
                            LinhaMatricula.Columns.Pk_LinhaMatricula & " Pk_LinhaMatricula",
                            LinhaMatricula.Columns.TransitaAno & " TransitaAno",
                            LinhaMatricula.Columns.Fk_SituacaoMatricula,
                            LinhaMatricula.Columns.DataSituacao,
                            MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                            MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                            MatrizCurricular.OrdemColumn.QualifiedName,
                            Disciplina.Columns.NomeExtenso & " NomeExtenso",
                            OfertaTurno.Columns.Numero & " Numero",
                            Curso.Columns.Fk_NivelEnsino & " Fk_NivelEnsino") _
                  .From(LinhaMatricula.Schema) _
                 .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
        .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
        .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
        .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
        .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
         .BuildSqlStatement()
        ' The left join to LinhaMatriculaNota adds no selected column, so the DISTINCT in the
        ' select collapses any duplicate rows it produces. The filters keep the enrollment and the
        ' offer's class, drop situation 5, and require the distribution year to equal the
        ' enrollment level.
        sqlText &= " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula AND " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 " &
               "AND " & Matricula.Columns.Fk_Nivel & " = " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " "
        ' When checking is on, only lines in situation 1 or 8 and enrollments in situation 1 or 6
        ' pass. Passing False lists disciplines in any situation except 5.
        If verificarSituacao Then
            sqlText &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8) AND " &
                Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6)"
        End If
        sqlText &= " ORDER BY " & MatrizCurricular.OrdemColumn.QualifiedName

        Dim Util As New GLOBAL_.UtilService

        ' Only the enrollment and the class are bound here; idAluno and anoLectivo play no part in
        ' this query.
        Dim dtDisciplinas = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText,
                                  SQL.Parameter("pkMatricula", pkMatricula), SQL.Parameter("pkTurma", pkTurma))
        ' The situation ids to resolve are every line situation in the result plus the
        ' enrollment's own.
        Dim lstSituacao = DataTables.Distinct(dtDisciplinas, "Fk_SituacaoMatricula").Concat({mat.Fk_SituacaoDaMatricula})

        '@@@@@@@@@@@@@@@@@@@@@@
        '@@@@@@ ADIÇÔES CURRICULARES @@@@@@
        '@@@@@@@@@@@@@@@@@@@@@@
        Dim dtAdicoesCurriculares As New DataTable
        ' Additions are found by student and class, not by enrollment key. The table stays empty
        ' when comEnsinoArticulado is False.
        If comEnsinoArticulado Then
            sqlText = DB.Select("" & AdicaoCurriculoAluno.Columns.Fk_TipoAvaliacao,
                                    AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno,
                                    AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula,
                                    Disciplina.Columns.Pk_Disciplina,
                                    Disciplina.Columns.NomeExtenso) _
                      .From(Disciplina.Schema) _
                     .InnerJoin(AdicaoCurriculoAluno.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn) _
            .BuildSqlStatement()
            sqlText &= " WHERE " & Matricula.Fk_AlunoColumn.QualifiedName & " = @idAluno AND " & Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma"

            dtAdicoesCurriculares = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText,
                                          SQL.Parameter("idAluno", idAluno), SQL.Parameter("pkTurma", pkTurma))

            ' The additions' situations are added so the single dictionary built next resolves
            ' them as well.
            lstSituacao = lstSituacao.Concat(DataTables.Distinct(dtAdicoesCurriculares, "Fk_SituacaoMatricula"))
        End If
        Dim dicSituacao = EnsinoBasico.UtilService.HashSituacao(lstSituacao)
        Dim SitAluno = mat.Fk_SituacaoDaMatricula
        Dim SituacaoDaMatricula = GetAbreviaturaEDescricaoSituacao(SitAluno, dicSituacao)

        ' Reads exam records for the enrollment's student in the given school year, limited to
        ' classes of that same year. This query runs through the builder's ExecuteDataSet, not
        ' SQL.Q, and the first-phase grade is aliased as Fk_NotaExame.
        Dim dtExames As DataTable = DB.Select("DISTINCT " & RegistoExame.Columns.NotaExame1Fase & " Fk_NotaExame",
                            RegistoExame.Columns.Fk_Disciplina _
                            & " Fk_Disciplina",
                              RegistoExame.Columns.AlunoExterno & " Externo",
                              RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase") _
                              .From(RegistoExame.Schema) _
                            .InnerJoin(Matricula.Fk_AlunoColumn, RegistoExame.Fk_AlunoColumn) _
                            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                            .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula) _
                            .And(RegistoExame.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                           .ExecuteDataSet.Tables(0)

        For Each drAlunoDisciplina As DataRow In dtDisciplinas.Rows

            Dim lnMatricula As Integer = DataRows.Try(drAlunoDisciplina, "Pk_LinhaMatricula", 0)
            Dim pkDisciplina As Integer = DataRows.Try(drAlunoDisciplina, "Fk_Disciplina", 0)
            Dim NotaExame As String = ""
            Dim NotaExame2Fase As String = ""
            Dim ExameExterno As Boolean = False
            ' The discipline id is concatenated into a DataTable filter expression. If several
            ' exam rows match, only the first is used.
            Dim drs As DataRow() = dtExames.Select("Fk_Disciplina = " & pkDisciplina)
            If drs.Count > 0 Then
                ' When a matching exam row exists, a null first-phase grade becomes "0". Without a
                ' match, both grades stay empty and the external flag stays False.
                NotaExame = DataRows.Try(Of String)(drs(0), "Fk_NotaExame", "0")
                NotaExame2Fase = DataRows.Try(drs(0), "NotaExame2Fase")
                ExameExterno = DataRows.Try(Of Boolean)(drs(0), "Externo", False)
            End If
            Dim situaMatricula As Integer = DataRows.Try(drAlunoDisciplina, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, 1)
            Dim toGet2 = GetAbreviaturaEDescricaoSituacao(situaMatricula, dicSituacao)
            Dim DataSituação = DataRows.Try(Of Date)(drAlunoDisciplina, "DataSituacao", New Date(1900, 1, 1))

            Dim pkAvOrExam = 0
            Dim pkGrupoOpcional As Integer = DataRows.Try(drAlunoDisciplina, "Fk_GrupoOpcaoDisciplinar", 0)
            ' The line key, transit flag, assessment type and line situation come from the row.
            ' Student-level values come from mat, so the enrollment situation is the same on every
            ' discipline row.
            Dim Data As New DTOAlunoNotasFaltasDisciplina(pkDisciplina, pkGrupoOpcional, pkAvOrExam, idAluno, pkMatricula,
                                                              lnMatricula, DataRows.Try(drAlunoDisciplina, "TransitaAno", False), mat.AlunoPIEF, mat.AlunoComNEE, mat.Cei, mat.CurriculoAlternativo,
                                                          DataRows.Try(drAlunoDisciplina, DistribuicaoCurricular.Columns.Fk_TipoAvaliacao, 0), mat.Fk_Nivel,
                                                          situaMatricula, toGet2.Item2, toGet2.Item1,
                                                          SitAluno, SituacaoDaMatricula.Item2, SituacaoDaMatricula.Item1, NotaExame, NotaExame2Fase, ExameExterno, mat.AdmitidoExameCasosEspeciais)
            ' The discipline name has the optional-group text from ConstroiGrupoOpcaoDisciplinar
            ' appended to it.
            Data.NomeDisciplina = DataRows.Try(drAlunoDisciplina, "NomeExtenso") & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(pkGrupoOpcional, False)
            Data.Data = If(DataSituação.Year = 1900, "", DataSituação.To_ddmmyyyy_ZeroPadded)
            ' Turno receives the shift offer number.
            Data.Turno = DataRows.Try(drAlunoDisciplina, "Numero")

            res.Add(Data)
        Next

        ' Additions are appended after all regular disciplines, so they never mix into the matrix
        ' order.
        If comEnsinoArticulado Then
            For Each drAdicCurric As DataRow In dtAdicoesCurriculares.Rows
                Dim situaMatricula As Integer = DataRows.Try(drAdicCurric, AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula, 1)
                Dim toGet2 = GetAbreviaturaEDescricaoSituacao(situaMatricula, dicSituacao)
                ' This value is passed in the transit-year position, so every addition row is
                ' marked as transiting.
                Dim LinhaMatricula = True

                ' The addition key fills the enrollment-line slot, the group and exam key are 0,
                ' and the exam grades are empty.
                Dim Data = New DTOAlunoNotasFaltasDisciplina(DataRows.Try(drAdicCurric, Disciplina.Columns.Pk_Disciplina, 0), 0, 0, idAluno, pkMatricula,
                                                             DataRows.Try(drAdicCurric, AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno, 0), LinhaMatricula, mat.AlunoPIEF, mat.AlunoComNEE, mat.Cei, mat.CurriculoAlternativo,
                                                         DataRows.Try(drAdicCurric, AdicaoCurriculoAluno.Columns.Fk_TipoAvaliacao, 0), mat.Fk_Nivel,
                                                         situaMatricula, toGet2.Item2, toGet2.Item1,
                                                         SitAluno, SituacaoDaMatricula.Item2, SituacaoDaMatricula.Item1, "", "", False, mat.AdmitidoExameCasosEspeciais)

                ' This flag marks the row so that its line key is read as an addition key rather
                ' than an enrollment line key.
                Data.AdicaoCurricular = True
                Data.NomeDisciplina = DataRows.Try(drAdicCurric, Disciplina.Columns.NomeExtenso)

                res.Add(Data)
            Next
        End If

        Return res
    End Function

End Class
End Namespace
