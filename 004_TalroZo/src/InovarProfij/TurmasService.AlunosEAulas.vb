' Builds DTO lists from the school database: students of a class and discipline, a school's
' classes for one year, per-student lessons and absences for one period, and the joint-class
' disciplines of a professor. Most methods run one SubSonic query, gather the distinct foreign
' keys of the result and load the related records in one batch into dictionaries keyed by id. The
' row loop then reads those dictionaries instead of querying row by row. The lessons-and-absences
' method takes its student list from another member of this partial class and merges two
' separately fetched sets of totals into it. No state is shared between calls, since each method
' creates the service objects it uses.
Imports System.Data
Imports SubSonic
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports Combos
Imports System.Web
Imports System.Linq
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace InovarProfij

    Partial Public Class TurmasService
        ''' <summary>
        ''' Returns one DTO per enrolment line of the class in the given discipline, combining
        ''' matrícula data, the line's situation and the evaluation type from the curricular
        ''' distribution. Passing 0 for pkOfertaTurno covers every shift, and excluiNF drops lines
        ''' whose situation id is 5.
        ''' </summary>
        Public Function DaListaAlunosDaTurmaEDisciplina(pkTurma As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, excluiNF As Boolean) As List(Of DTOAlunoDaTurmaEUnidadeCurricular)
            Dim lAlunos As New List(Of DTOAlunoDaTurmaEUnidadeCurricular)
            ' The join chain goes from the enrolment through its line, the shift offer, the
            ' curricular offer and the matrix down to the distribution rows of that matrix. The
            ' "PIEF" and "NEE" aliases are what the row loop reads those two columns by.
            Dim SQLSELECT As SqlQuery = DB.Select(Matricula.Columns.Pk_Matricula, _
                                                  Matricula.Columns.NumeroOrdemTurma, _
                                                  Matricula.Columns.Fk_Aluno, _
                                                  Matricula.Columns.Fk_SituacaoDaMatricula, _
                                                  Matricula.Columns.DataMatricula, _
                                                  Matricula.Columns.DataSituacaoDaMatricula, _
                                                  Matricula.Columns.AlunoPIEF & " PIEF", Matricula.Columns.AlunoComNEE & " NEE", LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatricula.Columns.Fk_SituacaoMatricula, LinhaMatricula.Columns.TransitaAno, LinhaMatricula.Columns.DataSituacao, DistribuicaoCurricular.Columns.Fk_TipoAvaliacao). _
        From(Matricula.Schema). _
        InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn). _
        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn). _
        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn). _
        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn). _
        InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn). _
                Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma). _
                And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina). _
                And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(New Turma(pkTurma).Fk_Ano)

            ' Zero is treated as "no shift filter", so the query keeps the lines of all shifts of
            ' the class.
            If pkOfertaTurno <> 0 Then
                SQLSELECT.And(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkOfertaTurno)
            End If
            If excluiNF Then
                SQLSELECT.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
            End If

            ' Only the first table of the data set is read, since the query builds a single
            ' SELECT.
            Dim dtAlunos As DataTable = SQLSELECT.ExecuteDataSet().Tables(0)
            ' Identities are loaded once for the distinct student ids instead of once per row. If
            ' a student has several lines in the discipline, that student appears once in this key
            ' list.
            Dim dIDsAlunos = DataTables.Distinct(Of Integer)(dtAlunos, Matricula.Columns.Fk_Aluno)
            Dim dIdents As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dIDsAlunos)
            ' Both the matrícula situation and the line situation are resolved through the same
            ' dictionary, so the ids of both columns are joined into one list before the lookup is
            ' built.
            Dim ldIDsSituacao = Linq.Enumerable.Concat(Of Integer)(DataTables.Distinct(Of Integer)(dtAlunos, Matricula.Columns.Fk_SituacaoDaMatricula), DataTables.Distinct(Of Integer)(dtAlunos, LinhaMatricula.Columns.Fk_SituacaoMatricula)).ToList
            Dim dSituacao As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(ldIDsSituacao)

            Dim globalUtilService = New TalroZo.GLOBAL_.UtilService
            ' Each result row becomes one DTO, so a student with two matching lines yields two
            ' entries.
            For Each drAluno As DataRow In dtAlunos.Rows
                Dim alunoID As Integer = CInt(drAluno(Matricula.Columns.Fk_Aluno))
                Dim ident = dIdents(alunoID)
                ' A student whose identity has a null or empty name is left out of the result
                ' entirely.
                If globalUtilService.TryGetValue(Of String)(ident.Nome, "") = "" Then
                    Continue For
                End If
                ' A null situation on either the matrícula or the line is read as id 1, and its
                ' abbreviation is then looked up under that id.
                Dim fkSitMat = globalUtilService.TryGetValue(Of Integer)(drAluno(Matricula.Columns.Fk_SituacaoDaMatricula), 1)
                Dim fkSitMatLinha = globalUtilService.TryGetValue(Of Integer)(drAluno(LinhaMatricula.Columns.Fk_SituacaoMatricula), 1)
                Dim sitMatr = dSituacao(fkSitMat).Abreviatura
                Dim sitMatrL = dSituacao(fkSitMatLinha).Abreviatura
                ' The arguments are, in order: student, name, matrícula, process number, order
                ' number (0 when null), matrícula situation, line flags and ids, the class, line
                ' situation, dates as strings ("" when null), evaluation type (0 when missing),
                ' PIEF and NEE flags (False when null), and a constant False.
                lAlunos.Add(New DTOAlunoDaTurmaEUnidadeCurricular(alunoID, _
                                                                  ident.Nome, _
                                                                  drAluno(Matricula.Columns.Pk_Matricula), _
                                                                  ident.NumeroProcesso, _
                                                                  globalUtilService.TryGetValue(Of Integer)(drAluno(Matricula.Columns.NumeroOrdemTurma), 0), _
                                                                  fkSitMat, _
                                                                  sitMatr, _
                                                                  globalUtilService.TryGetValue(Of Boolean)(drAluno(LinhaMatricula.Columns.TransitaAno), False), _
                                                                  drAluno(LinhaMatricula.Columns.Pk_LinhaMatricula), _
                                                                  pkTurma, _
                                                                  fkSitMatLinha, _
                                                                  sitMatrL, _
                                                                  globalUtilService.TryGetValue(Of String)(drAluno(LinhaMatricula.Columns.DataSituacao), ""), _
                                                                  DataRows.Try(Of Integer)(drAluno, DistribuicaoCurricular.Columns.Fk_TipoAvaliacao, 0), _
                                                                  globalUtilService.TryGetValue(Of String)(drAluno(Matricula.Columns.DataMatricula), ""), _
                                                                  globalUtilService.TryGetValue(Of String)(drAluno(Matricula.Columns.DataSituacaoDaMatricula), ""), _
                                                                  globalUtilService.TryGetValue(Of Boolean)(drAluno("PIEF"), False), _
                                                                  globalUtilService.TryGetValue(Of Boolean)(drAluno("NEE"), False), _
                                                                  False))

            Next
            Return lAlunos

        End Function
        ''' <summary>
        ''' Lists the classes of one school and school year whose year level is in the set returned
        ''' by GetListOfAnosProfij, ordered by year level and then by designation.
        ''' </summary>
        Public Function DaListaTurmasFiltroEscola(pkEscolaAgrupamento As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            Dim utilsService As New UtilsService
            Dim lTurmas As New List(Of DTOTurmas)


            ' The SQL text built here is only kept in a local, and the next line builds the same
            ' query again to execute it.
            Dim query As String = DB.Select.From(Turma.Schema).Where(Turma.Columns.Fk_Escola).IsEqualTo(pkEscolaAgrupamento).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).In(utilsService.GetListOfAnosProfij).OrderAsc(Turma.Columns.Fk_Ano).OrderAsc(Turma.Columns.Designacao).BuildSqlStatement()
            Dim dtTurmas As DataTable = DB.Select.From(Turma.Schema).Where(Turma.Columns.Fk_Escola).IsEqualTo(pkEscolaAgrupamento).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).In(utilsService.GetListOfAnosProfij).OrderAsc(Turma.Columns.Fk_Ano).OrderAsc(Turma.Columns.Designacao).ExecuteDataSet().Tables(0)

            ' Year names, schools and course names are each loaded once for the distinct keys in
            ' the result, so the loop below needs no further queries.
            Dim dAnos As Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(DataTables.Distinct(dtTurmas, Turma.Columns.Fk_Ano))
            Dim dEscolas As Dictionary(Of Integer, InovarDal.DALIDENT.EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(DataTables.Distinct(dtTurmas, Turma.Columns.Fk_Escola))
            Dim serviceCurriculos = New EnsinoBasico.CurriculosService
            Dim dCursos As Dictionary(Of Integer, List(Of String)) = serviceCurriculos.DaIDNomeCursoPelasTurmas(DataTables.Distinct(dtTurmas, Turma.Columns.Pk_Turma))

            Dim globalUtilService = New TalroZo.GLOBAL_.UtilService
            For Each drTurma As DataRow In dtTurmas.Rows
                Dim ano As InovarDal.DALIDENT.NomeAnoEscolar = dAnos(DataRows.Try(Of Integer)(drTurma, Turma.Columns.Fk_Ano, 0))
                Dim escola As InovarDal.DALIDENT.EscolasAgrupamento = dEscolas(DataRows.Try(Of Integer)(drTurma, Turma.Columns.Fk_Escola, 0))
                ' The course list of each class must hold at least two entries, because the first
                ' and the second are passed on separately to the DTO.
                Dim lstCursos As List(Of String) = dCursos(DataRows.Try(Of Integer)(drTurma, Turma.Columns.Pk_Turma, 0))
                Dim nomeAbreviadoAnoLectivo As String = ano.NomeAbreviadoParaTurma

                ' Raw columns are read by name without conversion for the key fields and the
                ' migration flag. The optional director, weekday, manager and attendance hours
                ' fall back to 0 or "" when null.
                lTurmas.Add(New DTOTurmas(drTurma("PK_Turma"), _
                                          drTurma("FK_Ano"), _
                                          drTurma("FK_Escola"), _
                                          drTurma("Designacao"), _
                                          ano.Designacao, _
                                          nomeAbreviadoAnoLectivo, _
                                          escola.NomeEscola, _
                                          drTurma("MigrouTurmaParaNovoAno"), _
                                          lstCursos(0), _
                                          lstCursos(1), _
                                          DataRows.Try(Of Integer)(drTurma, Turma.Columns.Fk_ProfessorDirectorTurma, 0), _
                                          DataRows.Try(Of Integer)(drTurma, Turma.Columns.DTDiaSemanaAtende, 0), _
                                          DataRows.Try(Of Integer)(drTurma, Turma.Columns.Fk_Gestor, 0), DataRows.Try(Of String)(drTurma, Turma.Columns.HoraInicioDTAtende, ""), _
                                          DataRows.Try(Of String)(drTurma, Turma.Columns.HoraTermoDTAtende, ""), anoLectivo))


            Next


            Return lTurmas
        End Function

        ''' <summary>
        ''' Builds the attendance summary of the class for one discipline and one term: one entry
        ''' per student with lessons given, justified, unjustified and disciplinary absences, plus
        ''' planned lessons. The entries are produced in two passes over differently keyed results.
        ''' </summary>
        Public Function DaListaAulasPDAeFaltasModulos(pkTurma As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, periodo As Integer, lDatasPeriodos As List(Of DateTime), utilizaSumarios As Boolean) As List(Of DTOAlunoESintese)
            Dim lTotaisAlunos As New List(Of DTOAlunoESintese)
            Dim service As New MatriculasService
            Dim serviceMatriculasNL As New TalroZo.EnsinoBasico.MatriculasNovoLayoutService
            Dim lAlunos As List(Of DTOAlunoDaTurmaEUnidadeCurricular) = Me.DaListaAlunosDaTurmaEModulo(pkTurma, pkDisciplina, pkOfertaTurno, True)
            ' The LinhaMatriculaModulo records are loaded in one batch for every line of the
            ' listed students. The year-transition flag and the module shift offer are read from
            ' them.
            Dim dLinhaMatricula As Dictionary(Of Integer, LinhaMatriculaModulo) = EnsinoBasico.UtilService.HashLinhaMatriculaModulo(lAlunos.Select(Function(x) x.FK_LinhaMatricula).ToList)

            Dim dataInicioPeriodo As DateTime
            Dim dataFimPeriodo As DateTime

            ' lDatasPeriodos holds start/end pairs in term order, so term p uses indices 2p-2 and
            ' 2p-1. For example, periodo 2 reads elements 2 and 3. Any other value leaves both
            ' dates at DateTime's default, and the list needs at least 2·periodo entries.
            Select Case periodo
                Case 1
                    dataInicioPeriodo = lDatasPeriodos(0)
                    dataFimPeriodo = lDatasPeriodos(1)
                Case 2
                    dataInicioPeriodo = lDatasPeriodos(2)
                    dataFimPeriodo = lDatasPeriodos(3)
                Case 3
                    dataInicioPeriodo = lDatasPeriodos(4)
                    dataFimPeriodo = lDatasPeriodos(5)
            End Select

            Dim lPKMatriculas As List(Of Integer) = lAlunos.Select(Function(x) x.FK_Matricula).ToList
            Dim matService As New MatriculasService
            ' Lessons given and absences come back per matrícula for the chosen date range. Each
            ' student is matched to them by FK_Matricula in the loop below.
            Dim lTotAlunos As List(Of DTOAlunoESintese) = matService.DaAulasEFaltasDaMatriculaModulos(lPKMatriculas, pkTurma, pkDisciplina, pkOfertaTurno, dataInicioPeriodo, dataFimPeriodo, periodo)
            For Each dto In lAlunos
                Dim transita = False
                If dLinhaMatricula.ContainsKey(dto.FK_LinhaMatricula) Then
                    transita = dLinhaMatricula(dto.FK_LinhaMatricula).TransitaAno
                End If
                Dim dadas As Integer = 0
                Dim injust As Integer = 0
                Dim just As Integer = 0
                Dim disp As Integer = 0
                Dim fkMatricula As Integer = dto.FK_Matricula
                ' This is a linear search in the totals for every student, and only the first
                ' match is used. A student with no totals keeps zero for all four counts.
                Dim dtoAulas = lTotAlunos.Where(Function(x) x.FK_Matricula = fkMatricula)
                If dtoAulas.Count > 0 Then
                    Dim dtoAula As DTOAlunoESintese = dtoAulas(0)
                    dadas = dtoAula.AulasDadas
                    injust = dtoAula.FaltasInjustificadas
                    just = dtoAula.FaltasJustificadas
                    disp = dtoAula.FaltasDisciplinares
                End If
                ' The entry is created with 0 in the sixth position. Planned lessons are filled in
                ' by the second pass, and only when a planned/given record exists for the line.
                lTotaisAlunos.Add(New DTOAlunoESintese(fkMatricula, dto.NomeAluno, _
                                                       dto.Processo, dto.Ordem, transita, _
                                                       0, dadas, just, _
                                                       injust, disp, dto.PK_Aluno, dto.FK_SituacaoDisciplina, dto.FK_Situacao, dto.DescricaoSituacaoDisciplina, dto.DescricaoSituacao, dto.FK_LinhaMatricula, dLinhaMatricula(dto.FK_LinhaMatricula).Fk_OfertaTurnoModulo))
            Next
            'obter as aulas previstas
            Dim daulasPrevistasDadas As PrevistasDadasProfijCollection = matService.DaAulasPrevistasEDadasAlunosProfij(lPKMatriculas, pkDisciplina, periodo)

            ' The second pass matches by enrolment line rather than matrícula. When sumários are
            ' not used, lessons given are replaced by the planned/given record, or set to 0 when
            ' none exists. When they are used, the count from the absences totals is kept.
            For Each dto In lTotaisAlunos
                Dim fkLinhaMatricula As Integer = dto.FK_LinhaMatricula
                Dim lresult = daulasPrevistasDadas.Where(Function(x) x.FK_LinhaMatricula = fkLinhaMatricula)
                If lresult.Count = 0 Then
                    If utilizaSumarios = False Then
                        dto.AulasDadas = 0
                    End If
                Else
                    Dim ent As PrevistasDadasProfij = lresult(0)
                    dto.AulasPrevistas = CInt(ent.AulasPrevistas)
                    If utilizaSumarios = False Then
                        dto.AulasDadas = CInt(ent.AulasDadas)
                    End If
                End If
            Next

            Return lTotaisAlunos


        End Function
        ''' <summary>
        ''' Lists the disciplines a professor teaches in joint-class groups for the given shift
        ''' offers, skipping offers with zero weekly hours. The result starts with one combined
        ''' entry, followed by one entry per distinct class.
        ''' </summary>
        Public Function DaListaDisciplinasAulasConjuntasProfessor(pkProfessor As Integer, lPKOfertaTurno As List(Of Integer), grupo As Integer) As List(Of DTODisciplinasConjuntas)
            Dim lDisciplinas As New List(Of DTODisciplinasConjuntas)


            ' DISTINCT is written as a prefix of the first column string, so it applies to the
            ' whole SELECT list. The aliases given here are the names the rows are read by later.
            Dim sqlSelect As SqlQuery = DB.Select(
                "DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                Disciplina.Columns.NomeExtenso & " NomeExtenso",
                OfertaTurno.Columns.Numero & " Numero",
                GrupoAulasConjunta.Columns.Grupo & " Grupo",
                OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                Turma.Columns.Pk_Turma & " Pk_Turma",
                Turma.Columns.Designacao & " Designacao",
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                MatrizCurricular.Columns.Ordem).
            From(GrupoAulasConjunta.Schema).
            InnerJoin(OfertaProfessor.Pk_OfertaProfessorColumn, GrupoAulasConjunta.Fk_OfertaProfessorColumn).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            Where(OfertaProfessor.Columns.Fk_OfertaTurno).In(lPKOfertaTurno).
            And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).
            And(OfertaCurricular.Columns.CargaHorariaSemanal).IsNotEqualTo(0)
            ' A group of 0 or less adds no filter, so rows of all groups are returned. The
            ' combined entry's text then shows the parameter value, for example "(G0)".
            If grupo > 0 Then
                sqlSelect.And(GrupoAulasConjunta.Columns.Grupo).IsEqualTo(grupo)
            End If
            ' Ordering by matrix order and then designation decides which row is first. That row
            ' supplies the combined entry and the row kept for each class.
            sqlSelect.OrderAsc(MatrizCurricular.Columns.Ordem).OrderAsc(Turma.Columns.Designacao)

            Dim dtDisciplinas As DataTable = sqlSelect.ExecuteDataSet().Tables(0)
            ' With no rows there is neither a combined entry nor per-class entries, and the list
            ' comes back empty.
            If dtDisciplinas.Rows.Count = 0 Then
                Return lDisciplinas
            End If

            Dim dr As DataRow = dtDisciplinas.Rows(0)
            Dim pkDisciplina As Integer = dr("Pk_Disciplina")
            Dim nomeDisciplina As String = dr("NomeExtenso")
            Dim numeroDisc As Integer = dr("Numero")
            ' The label is the discipline name, then the shift number when it is above 1, then the
            ' group parameter. For example, number 2 and group 3 give "name (T2) (G3)", while
            ' number 1 gives "name (G3)".
            Dim texto As String = nomeDisciplina & If(numeroDisc > 1, " (T" & numeroDisc & ")", "") & " (G" & grupo & ")"
            Dim pkMatrizCurricular As Integer = dr(MatrizCurricular.Columns.Pk_MatrizCurricular)

            ' The combined entry takes discipline, number, option group and matrix from the first
            ' row alone. It has class 0, an empty designation and the flag True.
            Dim disciplinaConjunta As New DTODisciplinasConjuntas(pkDisciplina, nomeDisciplina, grupo, numeroDisc, 0, "", True, dr(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar), pkMatrizCurricular, "")
            disciplinaConjunta.AtribuiTexto(texto)
            ' Every (class, shift offer) pair of the result is attached to the combined entry,
            ' including several pairs from the same class.
            For Each drTurma As DataRow In dtDisciplinas.Rows
                disciplinaConjunta.Add(DataRows.Try(Of Integer)(drTurma, "Pk_Turma", 0), DataRows.Try(Of Integer)(drTurma, "Pk_OfertaTurno", 0))
            Next
            lDisciplinas.Add(disciplinaConjunta)

            Dim lPK_Turmas As New List(Of Integer)
            ' Classes that are already in lPK_Turmas are skipped, so each class gets only the
            ' first of its rows in query order and the shift offers of any later rows are dropped.
            For Each drTurma As DataRow In dtDisciplinas.Rows
                Dim pkTurma As Integer = drTurma("Pk_Turma")
                If lPK_Turmas.Contains(pkTurma) Then
                    Continue For
                Else
                    lPK_Turmas.Add(pkTurma)
                    ' Unlike the combined entry, each class entry uses its own row's Grupo column,
                    ' the flag False and the row's own class key.
                    Dim disciplinaTurma As New DTODisciplinasConjuntas(drTurma("Pk_Disciplina"), _
                                                                       drTurma("NomeExtenso"), _
                                                                       drTurma("Grupo"), _
                                                                       drTurma("Numero"), _
                                                                       pkTurma, _
                                                                       drTurma("Designacao"), _
                                                                       False, _
                                                                       drTurma("Fk_GrupoOpcaoDisciplinar"), _
                                                                       drTurma("Pk_MatrizCurricular"), _
                                                                       "")
                    ' The per-class label is "Turma - " followed by the class designation. It
                    ' carries only the single (class, shift offer) pair of its row.
                    disciplinaTurma.AtribuiTexto("Turma - " & DataRows.Try(drTurma, "Designacao"))
                    disciplinaTurma.Add(DataRows.Try(Of Integer)(drTurma, "Pk_Turma", 0), DataRows.Try(Of Integer)(drTurma, "Pk_OfertaTurno", 0))
                    lDisciplinas.Add(disciplinaTurma)
                End If
            Next
            Return lDisciplinas
        End Function

    End Class

End Namespace
