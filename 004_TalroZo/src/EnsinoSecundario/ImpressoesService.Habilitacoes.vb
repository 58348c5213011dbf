' Builds the DataTables behind the printed secondary-school qualification listings. Each table has
' a subject name, the grades for years 10, 11 and 12, the exam grade and the final grade. Three
' builders read the student's active HabilitacoesSecundario record and its grade lines, and put
' the grades in course order through AlunoService. Two of them can also, or instead, draw the
' subject list from the student's enrolment in a given school year. The last member is an obsolete
' ImprimirMapa003F overload. It works out the period dates from the class settings and then passes
' them to the overload that takes explicit dates.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.Enums
Imports TalroZo.EnsinoBasico.Impressao
Imports TalroZo.GLOBAL_
Imports galnevex.Services
Imports MilaLia.Reporting.Enums
Imports MilaLia.Avaliacoes

Namespace EnsinoSecundario
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Returns one row per subject with grades as strings and the subject, option-group and type
    ''' ids as integers. When disciplinasMatricula is set, the enrolment list is returned on its own
    ''' and comNotas and comDisciplinas play no part.
    ''' </summary>
    Public Function DaHabilitacoesParaImpressaoRMAT(idAluno As Integer, _
                                                 comNotas As Boolean, _
                                                 comDisciplinas As Boolean, _
                                                 disciplinasMatricula As Boolean, _
                                                 anoLectivo As Integer) As DataTable

        ' The id columns stay on the returned table so the caller can match rows back to subjects.
        Dim ret As New DataTable
        ret.Columns.Add("Disciplina", GetType(String))
        ret.Columns.Add("Ano10", GetType(String))
        ret.Columns.Add("Ano11", GetType(String))
        ret.Columns.Add("Ano12", GetType(String))
        ret.Columns.Add("Exame", GetType(String))
        ret.Columns.Add("Final", GetType(String))
        ret.Columns.Add("IdDisciplina", GetType(Integer))
        ret.Columns.Add("IdGrupo", GetType(Integer))
        ret.Columns.Add("IdTipo", GetType(Integer))
        ' The table has no rows yet, so this only fixes the starting state. Rows added later
        ' become Unchanged at the end.
        ret.AcceptChanges()

        'Buscar disciplinas matriculas no ano lectivo
        If disciplinasMatricula Then

            ' Enrolled subjects come from curricular matrix, offer, shift, enrolment line,
            ' enrolment and class. The student and school year are matched, enrolments with
            ' situation 7 are left out, and only class years 14, 15 and 16 are kept. The join to
            ' the secondary type correspondence is outer, so subjects with no type mapping still
            ' appear.
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                    DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina
                    ).From(DALENSINOBASICO.MatrizCurricular.Schema) _
                .InnerJoin( _
                        DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                .LeftOuterJoin( _
                        DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).In(14, 15, 16) _
                .OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem) _
                .ExecuteDataSet.Tables(0)

            ' Each enrolled subject becomes a row with its name, five empty grade cells and its
            ' ids. The ids fall back to 0 when DataRows.Try gets no value.
            For Each dr As DataRow In dt.Rows
                ret.Rows.Add(
                    DataRows.Try(dr, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, ""),
                    "",
                    "",
                    "",
                    "",
                    "",
                    DataRows.Try(dr, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0),
                    DataRows.Try(dr, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                    DataRows.Try(dr, DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                    )
            Next

            ' Returns early, so no grade records are read in this mode and the table is returned
            ' without a final AcceptChanges.
            Return ret

        End If

        'Obter a Habilitação ativa
        Dim habSec = DALIDENT.DB.Select() _
                    .From(DALIDENT.HabilitacoesSecundario.Schema) _
                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                    .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                    .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()

        ' ExecuteSingle can give Nothing or an unsaved entity whose key is 0. Both cases mean the
        ' student has no active qualification, and the empty table is returned.
        If habSec Is Nothing OrElse habSec.Pk_HabilitacoesSecundario = 0 Then Return ret

        ' Loads every grade line that belongs to the active qualification record.
        Dim habSecNotas = (New DALIDENT.HabilitacoesSecundarioNotaCollection() _
                    .Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habSec.Pk_HabilitacoesSecundario) _
                    .Load()).GetList

        ' OrdenaListadisciplinasPelaOrdemCurso takes the raw grade lines and the curriculum key
        ' and returns the DTOs in course order. That order becomes the row order.
        Dim lista = (New AlunoService).OrdenaListadisciplinasPelaOrdemCurso(habSecNotas, habSec.Fk_Curriculo)
        For Each dtoHabsec In lista


            Dim nomeDisc = ""
            Dim Ano10 = ""
            Dim Ano11 = ""
            Dim Ano12 = ""
            Dim Exame = ""
            Dim final = ""

            ' comNotas fills both the name and all five grade cells. comDisciplinas, below, fills
            ' only the name. For example, comNotas False and comDisciplinas True gives
            ' "Matemática" with empty grades. With both False the row keeps only its ids.
            If comNotas Then
                nomeDisc = dtoHabsec.NomeDisciplina
                Ano10 = dtoHabsec.Nota10Ano
                Ano11 = dtoHabsec.Nota11Ano
                Ano12 = dtoHabsec.Nota12Ano
                Exame = dtoHabsec.NotaExame
                final = dtoHabsec.NotaFinal
            End If

            If comDisciplinas Then nomeDisc = dtoHabsec.NomeDisciplina


            ' The ids are written whatever the flags are, so blank rows still line up with their
            ' subjects.
            ret.Rows.Add(nomeDisc, Ano10, Ano11, Ano12, Exame, final, dtoHabsec.Fk_Disciplina, dtoHabsec.Fk_GrupoOpcaoDisciplinar, dtoHabsec.Fk_TipoDisciplina)
        Next

        ret.AcceptChanges()
        Return ret
    End Function

    ''' <summary>
    ''' Same inputs as the RMAT variant, but the enrolment list is merged with the qualification
    ''' grades instead of replacing them. The id columns are removed before returning, so the caller
    ''' gets only the six text columns.
    ''' </summary>
    Public Function DaHabilitacoesParaImpressao(idAluno As Integer, _
                                                 comNotas As Boolean, _
                                                 comDisciplinas As Boolean, _
                                                 disciplinasMatricula As Boolean, _
                                                 anoLectivo As Integer) As DataTable

        Dim ret As New DataTable
        ret.Columns.Add("Disciplina", GetType(String))
        ret.Columns.Add("Ano10", GetType(String))
        ret.Columns.Add("Ano11", GetType(String))
        ret.Columns.Add("Ano12", GetType(String))
        ret.Columns.Add("Exame", GetType(String))
        ret.Columns.Add("Final", GetType(String))
        ' These column names are used as is in the filter string built further down. Renaming them
        ' breaks the match.
        ret.Columns.Add("FK_Disciplina", GetType(Integer))
        ret.Columns.Add("FK_GrupoOpcaoDisciplinar", GetType(Integer))
        ret.Columns.Add("Fk_TipoDisciplina", GetType(Integer))
        ret.AcceptChanges()

        'Obter a Habilitação ativa
        Dim habSec = DALIDENT.DB.Select() _
                    .From(DALIDENT.HabilitacoesSecundario.Schema) _
                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                    .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                    .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()


        ' Without an active qualification the table stays empty, and the enrolment merge below can
        ' still run.
        If habSec IsNot Nothing AndAlso habSec.Pk_HabilitacoesSecundario <> 0 Then
            Dim habSecNotas = (New DALIDENT.HabilitacoesSecundarioNotaCollection() _
                .Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habSec.Pk_HabilitacoesSecundario) _
                .Load()).GetList

            Dim lista = (New AlunoService).OrdenaListadisciplinasPelaOrdemCurso(habSecNotas, habSec.Fk_Curriculo)
            For Each dtoHabsec In lista


                Dim nomeDisc = ""
                Dim Ano10 = ""
                Dim Ano11 = ""
                Dim Ano12 = ""
                Dim Exame = ""
                Dim final = ""

                If comNotas Then
                    nomeDisc = dtoHabsec.NomeDisciplina
                    Ano10 = dtoHabsec.Nota10Ano
                    Ano11 = dtoHabsec.Nota11Ano
                    Ano12 = dtoHabsec.Nota12Ano
                    Exame = dtoHabsec.NotaExame
                    final = dtoHabsec.NotaFinal
                End If

                ' disciplinasMatricula also forces the name here, because these rows may be
                ' carried into the merged result.
                If comDisciplinas OrElse disciplinasMatricula Then nomeDisc = dtoHabsec.NomeDisciplina

                ret.Rows.Add(nomeDisc, Ano10, Ano11, Ano12, Exame, final, dtoHabsec.Fk_Disciplina, dtoHabsec.Fk_GrupoOpcaoDisciplinar, dtoHabsec.Fk_TipoDisciplina)
            Next
            ret.AcceptChanges()
        End If

        'Buscar disciplinas matriculas e complementares no ano lectivo
        If disciplinasMatricula Then

            ' Same enrolment query as in the RMAT variant, except there is no class-year filter,
            ' so subjects from any year of enrolment in that school year are returned.
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                    DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina
                    ).From(DALENSINOBASICO.MatrizCurricular.Schema) _
                .InnerJoin( _
                        DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin( _
                        DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                .LeftOuterJoin( _
                        DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                .OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem) _
                .ExecuteDataSet.Tables(0)

            ' Copy keeps both the schema and the rows, and Clear empties ret but keeps its
            ' columns. ImportRow below therefore writes into a table with the same layout as the
            ' rows it copies from retAux.
            Dim retAux = ret.Copy
            ret.Clear()

            ' The merged table follows the enrolment list and its Ordem order. Qualification rows
            ' for subjects the student is not enrolled in this year are dropped.
            For Each dr As DataRow In dt.Rows

                Dim idDisc = DataRows.Try(dr, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim idGrupo = DataRows.Try(dr, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim idTipo = DataRows.Try(dr, DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                ' Matches on subject, option group and type together. For example, enrolled
                ' subject 5, group 0, type 2 gives the filter "FK_Disciplina = 5 AND
                ' FK_GrupoOpcaoDisciplinar = 0 AND Fk_TipoDisciplina = 2".
                Dim drsUltimasNotas = retAux.Select("FK_Disciplina = " & idDisc & " AND FK_GrupoOpcaoDisciplinar = " & idGrupo & _
                                                    " AND Fk_TipoDisciplina = " & idTipo)

                ' When several qualification rows match, only the first is taken. It brings its
                ' grades and ids along.
                If drsUltimasNotas.HasItems() Then
                    ret.ImportRow(drsUltimasNotas(0))
                Else
                    ' A subject with no grades yet gets only its name. Every other column, the ids
                    ' included, stays DBNull.
                    ret.Rows.Add(
                    DataRows.Try(dr, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, "")
                    )
                End If
            Next
        End If

        ' Removed only after the merge, because the Select filter above needs these columns.
        ret.Columns.Remove("FK_Disciplina")
        ret.Columns.Remove("FK_GrupoOpcaoDisciplinar")
        ret.Columns.Remove("Fk_TipoDisciplina")
        ret.AcceptChanges()

        Return ret

    End Function

    ''' <summary>
    ''' Always fills names and every grade column from the active qualification, in course order.
    ''' The anoLectivo parameter is not used in the body.
    ''' </summary>
    Public Function DaHabilitacoesParaImpressaoNovaConsulta(idAluno As Integer, _
                                                 anoLectivo As Integer) As DataTable

        Dim ret As New DataTable
        ret.Columns.Add("Disciplina", GetType(String))
        ret.Columns.Add("Ano10", GetType(String))
        ret.Columns.Add("Ano11", GetType(String))
        ret.Columns.Add("Ano12", GetType(String))
        ret.Columns.Add("Exame", GetType(String))
        ret.Columns.Add("Final", GetType(String))
        ret.Columns.Add("idDisciplina", GetType(Integer))
        ret.Columns.Add("idGrupo", GetType(Integer))
        ret.Columns.Add("idTipo", GetType(Integer))
        ret.AcceptChanges()

        'Obter a Habilitação ativa
        Dim habSec = DALIDENT.DB.Select() _
                    .From(DALIDENT.HabilitacoesSecundario.Schema) _
                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                    .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                    .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()

        ' Gives an empty table with the nine columns when there is no active qualification, as the
        ' other builders do.
        If habSec Is Nothing OrElse habSec.Pk_HabilitacoesSecundario = 0 Then Return ret

        Dim habSecNotas = (New DALIDENT.HabilitacoesSecundarioNotaCollection() _
                    .Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habSec.Pk_HabilitacoesSecundario) _
                    .Load()).GetList

        Dim lista = (New AlunoService).OrdenaListadisciplinasPelaOrdemCurso(habSecNotas, habSec.Fk_Curriculo)
        For Each dtoHabsec In lista

            ' Values go in by position, so this order must match the column order set above.
            ret.Rows.Add(dtoHabsec.NomeDisciplina,
                         dtoHabsec.Nota10Ano,
                         dtoHabsec.Nota11Ano,
                         dtoHabsec.Nota12Ano,
                         dtoHabsec.NotaExame,
                         dtoHabsec.NotaFinal,
                         dtoHabsec.Fk_Disciplina,
                         dtoHabsec.Fk_GrupoOpcaoDisciplinar,
                         dtoHabsec.Fk_TipoDisciplina)

        Next

        ret.AcceptChanges()
        Return ret
    End Function

    ''' <summary>
    ''' Obsolete with False, so callers get a compile-time warning, not an error.
    ''' </summary>
    <Obsolete("Usar ImprimirMapa003F com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas", False)>
    Public Function ImprimirMapa003F(pkTurma As Integer, _
                                     periodo As Integer, _
                                     lDisciplinas As List(Of DTODisciplinasTurma), _
                                     ordemProcesso As Boolean, _
                                     faltasPorPeriodo As Boolean, _
                                     anoLectivo As Integer, _
                                     lDatasPeriodo As List(Of DateTime), _
                                     ordenarAlfa As Boolean, _
                                     soMatriculados As Boolean, _
                                     comAverb As Boolean, _
                                     semAverb As Boolean, _
                                     semAverbPositivos As Boolean, _
                                     semAverNegativos As Boolean, _
                                     eTecnologico As Boolean, _
                                     comCifPositivosNasReprov As Boolean, _
                                     formatoNome As FormatoNomeAluno, _
                                     mostraFaltasSeExcuidoPorFaltas As Boolean, _
                                     mostraCIFNegativo As Boolean) As DataTable

        ' GetDatasSemestresOuPeriodos takes the class, the period, the supplied date list and the
        ' per-period-absences flag. It returns the start date, the end date and a maximum date for
        ' the EF situation. lDatasPeriodo and faltasPorPeriodo are used only here and are not
        ' passed on.
        Dim datas = Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, lDatasPeriodo, faltasPorPeriodo)
        ' All the other arguments are passed through in their original order, with the three
        ' resolved dates put in after periodo.
        Return ImprimirMapa003F(pkTurma, periodo, datas.DataInicio, datas.DataTermo, datas.DataMaxSituacaoEF, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, soMatriculados, comAverb, semAverb, semAverbPositivos, semAverNegativos, eTecnologico, comCifPositivosNasReprov, formatoNome, mostraFaltasSeExcuidoPorFaltas, mostraCIFNegativo)
    End Function

End Class
End Namespace
