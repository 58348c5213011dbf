' Builds the lists of disciplines offered to a class (turma) for display, printing and lesson
' summaries, and resolves a course's teaching level. Each list method first reads the curricular
' offers joined to their curriculum matrix and discipline. It then reads the turns (OfertaTurno)
' of those offers in a second query and matches them in memory through DataTable.Select or
' dictionaries keyed by offer. Option-group abbreviations or suffixes are appended to names, and
' multi-turn offers get a " (T1 + T2)" style suffix. The methods share no state; each opens its
' own queries and returns new DTO lists.
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls
Imports ICSharpCode.SharpZipLib.Zip
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia
Imports MilaLia.Avaliacoes
Imports MilaLia.Avaliacoes.Services
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports ServiceStack
Imports ServiceStack.Common.Extensions
Imports System.Drawing.Imaging
Imports ServiceStack.Text
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports System.Web
Imports System.Data.SqlClient
Imports System.Web.Configuration
Imports SubSonic

Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout


    ''' <summary>
    ''' Returns one DTO per curricular offer of the class that has a non-zero weekly load, in matrix
    ''' order. impressao keeps only disciplines flagged to show on the grade sheet. apenasComModulos
    ''' keeps only matrices that have vocational modules. Each DTO carries only the highest-numbered
    ''' turn of its offer, but its text names every turn.
    ''' </summary>
    Public Function DaListaDisciplinasTurma(ByVal pkTurma As Integer, Optional ByVal impressao As Boolean = False, Optional ByVal apenasComModulos As Boolean = False) As List(Of DTODisciplinasConjuntas)
        Dim list As New List(Of DTODisciplinasConjuntas)
        Dim professorService = New ProfessorService()


        ' Every selected column is grouped, so duplicate rows collapse into one. This matters once
        ' the optional module join adds one row per module. Ordem is grouped as well, so the ORDER
        ' BY below stays valid under GROUP BY.
        Dim SQL As SqlQuery =
                DB _
                    .Select(Disciplina.Pk_DisciplinaColumn.Group("Pk_Disciplina"),
                            Disciplina.NomeExtensoColumn.Group("NomeExtenso"),
                            MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"),
                            MatrizCurricular.OrdemColumn.Group(""),
                            OfertaCurricular.Pk_OfertaCurricularColumn.Group("Pk_OfertaCurricular"),
                            MatrizCurricular.Pk_MatrizCurricularColumn.Group("Pk_MatrizCurricular")) _
                    .From(OfertaCurricular.Schema) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn)
        ' Inner join, so matrices without any MatrizModuloVocacional row drop out entirely.
        If apenasComModulos Then SQL = SQL.InnerJoin(MatrizModuloVocacional.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn)
        ' Offers with zero weekly hours are excluded here, so they never reach the turn query or
        ' the list.
        SQL = SQL _
        .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
        .And(OfertaCurricular.Columns.CargaHorariaSemanal).IsNotEqualTo(0)
        ' Extra filter for printing: disciplines with MostraDisciplinaNaPauta = 0 are left out.
        If impressao Then
            SQL = SQL _
            .And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0)
        End If
        SQL = SQL _
        .OrderAsc(MatrizCurricular.Columns.Ordem)
        ' Both tables are disposed when the loop ends, so nothing built below may keep references
        ' to their rows.
        Using disciplinas As DataTable = SQL.ExecuteDataSet().Tables(0)
            ' Reads the turns of all offers found above in one query. Ascending Numero order means
            ' any loop over an offer's turns finishes on its highest number.
            Using dtTurnos As DataTable = _
                DB.Select(OfertaTurno.NumeroColumn.Group("Numero"),
                          OfertaTurno.Pk_OfertaTurnoColumn.Group("Pk_OfertaTurno"),
                          OfertaTurno.Fk_OfertaCurricularColumn.Group("Fk_OfertaCurricular")) _
                .From(OfertaTurno.Schema) _
                .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(disciplinas.Distinct("PK_OfertaCurricular")) _
                .OrderAsc(OfertaTurno.Columns.Numero) _
                .ExecuteDataSet().Tables(0)
                ' Lookup of option groups by key, built once for all rows. Rows without a group
                ' are read as key 0 by the line after next.
                Dim htGrupos = UtilService.HashGrupoOpcaoDisciplinar(disciplinas.Distinct("Fk_GrupoOpcaoDisciplinar"))
                For Each disc As DataRow In disciplinas.Rows

                    Dim pkGrupo As Integer = disc.Try("Fk_GrupoOpcaoDisciplinar", 0)
                    Dim nome As String = disc.Try("NomeExtenso")
                    ' Indexes htGrupos with pkGrupo, which is 0 when the row has no group. The
                    ' abbreviation, when not empty, is appended in parentheses, e.g. "Inglês" with
                    ' "I" gives "Inglês (I)".
                    Dim grupo As GrupoOpcaoDisciplinar = htGrupos(pkGrupo)
                    If grupo.Abreviatura <> "" Then
                        nome += " (" + grupo.Abreviatura + ")"
                    End If

                    Dim pkOfertaCurricular As Integer = disc.Try("PK_OfertaCurricular", 0)
                    ' With no turn rows for the offer, these defaults stand: turn key 0 and turn
                    ' number 1.
                    Dim pkOfertaTurno As Integer = 0 'Valor default, ainda nao existe logo nao faz mal sendo a seguir reescrito
                    Dim nrOfertaTurno As Integer = 1 'Valor default, ainda nao existe logo nao faz mal sendo a seguir reescrito
                    ' Filters the in-memory turn table by offer key; the key is an Integer, so the
                    ' filter expression is always numeric.
                    Dim dtTurnosDaOferta As DataRow() = dtTurnos.Select("Fk_OfertaCurricular = " & pkOfertaCurricular)
                    ' Overwrites on each pass, so the DTO ends up with the last turn row's key and
                    ' number, which is the highest Numero because of the query order.
                    For Each _turno As DataRow In dtTurnosDaOferta
                        pkOfertaTurno = _turno.Try("Pk_OfertaTurno", 0)
                        nrOfertaTurno = _turno.Try("Numero", 0)
                    Next
                    Dim JuntoAulasNasTurmasTxt As String = ""
                    ' The suffix is built only when the offer has two or more turns; a single-turn
                    ' offer keeps its plain name.
                    If dtTurnosDaOferta.Length > 1 Then

                        JuntoAulasNasTurmasTxt = " ("

                        ' Distinct turn numbers become "T" labels joined by " + ". For example,
                        ' turns 1 and 2 give " (T1 + T2".
                        JuntoAulasNasTurmasTxt += String.Join(" + ", dtTurnosDaOferta.Distinct("Numero").Select(Function(x) StringExt.FormatWith("T{0}", x)))
                        ' Asks ProfessorService about this offer. When it returns True, " + TT" is
                        ' added before the closing parenthesis, e.g. " (T1 + T2 + TT)".
                        Dim parTurno As Boolean = professorService.ListarSeHaProfessoresADarAulasAosTurnosDisponiveis(pkOfertaCurricular)
                        If parTurno Then
                            JuntoAulasNasTurmasTxt += " + TT"
                        End If

                        JuntoAulasNasTurmasTxt += ")"
                    End If
                    ' The turn passed is the highest number found (or 1); the reduced name
                    ' argument is left empty in this list.
                    Dim dtoDisciplina As New DTODisciplinasConjuntas(disc.Try("Pk_Disciplina", 0), nome, 0, nrOfertaTurno, pkTurma, "", False, pkGrupo, disc.Try(MatrizCurricular.Columns.Pk_MatrizCurricular, 0), "")

                    dtoDisciplina.AtribuiTexto(nome + JuntoAulasNasTurmasTxt)

                    ' Registers only the turn kept by the loop above, not every turn of the offer.
                    dtoDisciplina.Add(pkTurma, pkOfertaTurno)
                    dtoDisciplina.FK_OfertaCurricular = pkOfertaCurricular

                    list.Add(dtoDisciplina)
                Next
            End Using
        End Using


        Return list
    End Function

    ''' <summary>
    ''' Variant for lesson summaries. There are no printing or module filters, and the reduced name
    ''' is read too and gets the same group abbreviation. Every turn of each offer is registered on
    ''' the DTO, and no " + TT" check is made.
    ''' </summary>
    Public Function DaListaDisciplinasTurmaParaSumarios(ByVal pkTurma As Integer) As List(Of DTODisciplinasConjuntas)
        Dim list As New List(Of DTODisciplinasConjuntas)
        Dim professorService = New ProfessorService()
        ' Same grouped offer/matrix/discipline query as DaListaDisciplinasTurma, with NomeReduzido
        ' added and zero-load offers excluded.
        Dim SQL As SqlQuery = _
            DB _
                .Select(Disciplina.Pk_DisciplinaColumn.Group("Pk_Disciplina"), _
                        Disciplina.NomeExtensoColumn.Group("NomeExtenso"), _
                        Disciplina.NomeReduzidoColumn.Group("NomeReduzido"), _
                        MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"), _
                        MatrizCurricular.OrdemColumn.Group(""), _
                        OfertaCurricular.Pk_OfertaCurricularColumn.Group("Pk_OfertaCurricular"), _
                        MatrizCurricular.Pk_MatrizCurricularColumn.Group("Pk_MatrizCurricular")) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(OfertaCurricular.Columns.CargaHorariaSemanal).IsNotEqualTo(0) _
                .OrderAsc(MatrizCurricular.Columns.Ordem)
        Using disciplinas As DataTable = SQL.ExecuteDataSet().Tables(0)
            Using dtTurnos As DataTable = _
                DB.Select(OfertaTurno.NumeroColumn.Group("Numero"), _
                          OfertaTurno.Pk_OfertaTurnoColumn.Group("Pk_OfertaTurno"), _
                          OfertaTurno.Fk_OfertaCurricularColumn.Group("Fk_OfertaCurricular")) _
                .From(OfertaTurno.Schema) _
                .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(disciplinas.Distinct("PK_OfertaCurricular")) _
                .OrderAsc(OfertaTurno.Columns.Numero) _
                .ExecuteDataSet().Tables(0)
                Dim htGrupos = UtilService.HashGrupoOpcaoDisciplinar(disciplinas.Distinct("Fk_GrupoOpcaoDisciplinar"))
                For Each disc As DataRow In disciplinas.Rows

                    Dim pkGrupo As Integer = disc.Try("Fk_GrupoOpcaoDisciplinar", 0)
                    Dim nome As String = disc.Try("NomeExtenso")
                    Dim nomeR As String = disc.Try("NomeReduzido")
                    Dim grupo As GrupoOpcaoDisciplinar = htGrupos(pkGrupo)
                    If grupo.Abreviatura <> "" Then
                        nome += " (" + grupo.Abreviatura + ")"
                        nomeR += " (" + grupo.Abreviatura + ")"
                    End If

                    Dim pkOfertaCurricular As Integer = disc.Try("PK_OfertaCurricular", 0)

                    Dim dtTurnosDaOferta As DataRow() = dtTurnos.Select("Fk_OfertaCurricular = " & pkOfertaCurricular)
                    ' Starts with turn 1; the loop below replaces it when the offer has turns.
                    Dim dtoDisciplina As New DTODisciplinasConjuntas(disc.Try("Pk_Disciplina", 0), nome, 0, 1, pkTurma, "", False, pkGrupo, disc.Try(MatrizCurricular.Columns.Pk_MatrizCurricular, 0), nomeR)
                    ' Adds each turn key to the DTO and sets Turno on every pass. Turno therefore
                    ' ends as the highest Numero, e.g. 2 for an offer with turns 1 and 2.
                    For Each _turno As DataRow In dtTurnosDaOferta
                        Dim pkOfertaTurno As Integer = _turno.Try("Pk_OfertaTurno", 0)
                        Dim nrOfertaTurno As Integer = _turno.Try("Numero", 0)
                        dtoDisciplina.Turno = nrOfertaTurno
                        dtoDisciplina.Add(pkTurma, pkOfertaTurno)
                    Next

                    ' Same " (T1 + T2)" suffix rule as in DaListaDisciplinasTurma: only for two or
                    ' more turns.
                    Dim JuntoAulasNasTurmasTxt As String = ""
                    If dtTurnosDaOferta.Length > 1 Then
                        JuntoAulasNasTurmasTxt = " ("
                        JuntoAulasNasTurmasTxt += String.Join(" + ", dtTurnosDaOferta.Distinct("Numero").Select(Function(x) StringExt.FormatWith("T{0}", x)))
                        JuntoAulasNasTurmasTxt += ")"
                    End If

                    dtoDisciplina.AtribuiTexto(nome + JuntoAulasNasTurmasTxt)
                    dtoDisciplina.FK_OfertaCurricular = pkOfertaCurricular

                    list.Add(dtoDisciplina)
                Next
            End Using
        End Using

        Return list

    End Function

    ''' <summary>
    ''' Para que aparecem as disciplinas de ensino articulado
    ''' </summary>
    Public Function DaListaDisciplinasTurmaEDeEnsinoArticulado(idTurma As Integer,
                                                               impressao As Boolean) As List(Of DTODisciplinasTurma)
        ' Builds two blocks of rows: the disciplines of the class's curricular offers, then the
        ' disciplines added to individual students' curricula for this class. The second block
        ' goes after the first without any check against it.
        Dim lista As New List(Of DTODisciplinasTurma)
        Dim util = New UtilService()
        Dim tur As New Turma(idTurma)
        ' Unlike the other list methods, this query is not grouped and does not drop offers with
        ' zero weekly load.
        Dim query As SqlQuery = _
           DB _
               .Select(OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
                       Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                       Disciplina.Columns.NomeExtenso & " NomeExtenso",
                       Disciplina.Columns.NomeReduzido & " NomeReduzido",
                       MatrizCurricular.Columns.Ordem & " Ordem",
                       MatrizCurricular.Columns.Categoria & " Categoria",
                       MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                       MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                       OfertaCurricular.Columns.MaximoFaltas & " MaximoFaltas",
                       OfertaCurricular.Columns.CargaHorariaSemanal & " CargaHorariaSemanal") _
               .From(OfertaCurricular.Schema) _
               .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
               .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
               .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)
        ' For printing, a discipline must be both shown on the grade sheet and active.
        If impressao Then
            query = query.And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0) _
                .And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0)
        End If
        query = query.OrderAsc(MatrizCurricular.Columns.Ordem)
        Dim dt As DataTable = query.ExecuteDataSet.Tables(0)
        dt.UnNullify()

        ' All offers of the class with their discipline key, read without the printing filters.
        ' The second loop uses it to find the offer behind a discipline added to a student's
        ' curriculum.
        Dim SQL2 As SqlQuery =
                DB _
                    .Select(OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
                            MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                            MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                            OfertaCurricular.Columns.CargaHorariaSemanal & " CargaHorariaSemanal",
                            MatrizCurricular.Columns.Ordem & " Ordem",
                            MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina") _
                    .From(OfertaCurricular.Schema) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)

        Dim dt2 As DataTable = SQL2.ExecuteDataSet.Tables(0)
        dt2.UnNullify()

        ' Concat keeps duplicates, so an offer may appear twice; this does not change the IN
        ' filters that use the list.
        Dim dt_listaOfertaCurriculares As IEnumerable(Of Integer) = dt.Distinct("Pk_OfertaCurricular") _
            .Concat(dt2.Distinct("Pk_OfertaCurricular"))

        'constroi a lista de professores
        Dim sqlProfessores As SqlQuery =
                DB _
                    .Select(
                        New Aggregate(OfertaProfessor.Fk_ProfessorColumn, "FK_Professor",
                                      AggregateFunction.GroupBy),
                        New Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, AggregateFunction.GroupBy),
                        New Aggregate(OfertaProfessor.ActivoColumn, AggregateFunction.GroupBy),
                        New Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular",
                                      AggregateFunction.GroupBy)) _
                    .From(OfertaProfessor.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                    .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(dt_listaOfertaCurriculares.ToList) _
                    .And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0)
        Dim dtProfessores As DataTable = sqlProfessores.ExecuteDataSet().Tables(0)
        dtProfessores.UnNullify()

        ' Maps each offer to one professor name. When an offer has several active professors, the
        ' row read last overwrites the earlier ones.
        Dim htOfertaCurricularProfessores As New Dictionary(Of Integer, String)
        Dim htProfessores = UtilService.DaIdentProfs(dtProfessores.Distinct("FK_Professor"))
        ' Every FK_Professor in dtProfessores was passed to DaIdentProfs, so each row is looked up
        ' by its own professor key.
        For Each _row As DataRow In dtProfessores.Rows
            Dim professor As Professor = htProfessores(CInt(_row("FK_Professor")))
            htOfertaCurricularProfessores(CInt(_row("Fk_OfertaCurricular"))) = professor.Nome
        Next


        ' Keeps only the highest turn number per offer, e.g. turns 1 and 3 give 3. Offers with no
        ' turns are absent and fall back to 1 below.
        Dim SQLt As DataTable =
                DB.Select(New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max),
                          New Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, "Fk_OfertaCurricular",
                                        AggregateFunction.GroupBy)) _
                    .From(OfertaTurno.Schema) _
                    .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(dt_listaOfertaCurriculares) _
                    .ExecuteDataSet().Tables(0)
        SQLt.UnNullify()
        Dim htOfertaCurricularNumero As New Dictionary(Of Integer, Integer)
        For Each _row As DataRow In SQLt.Rows
            htOfertaCurricularNumero(CInt(_row("Fk_OfertaCurricular"))) = CInt(_row("Numero"))
        Next
        ' Defaults apply when lookups miss: an offer without an active professor gets an empty
        ' name, and one without turns gets turn 1.
        For Each disc As DataRow In dt.Rows
            Dim nomeProf As String = ""
            Dim nrTurno As Integer = 1
            Dim fkOfertaCurricular As Integer = CInt(disc("PK_OfertaCurricular"))
            If htOfertaCurricularProfessores.ContainsKey(fkOfertaCurricular) Then
                nomeProf = htOfertaCurricularProfessores(fkOfertaCurricular)
            End If
            If htOfertaCurricularNumero.ContainsKey(fkOfertaCurricular) Then
                nrTurno = htOfertaCurricularNumero(fkOfertaCurricular)
            End If
            ' The option-group suffix is appended to both the full and the reduced name.
            Dim sufixo As String = UtilService.ConstroiGrupoOpcaoDisciplinar(CInt(disc("FK_GrupoOpcaoDisciplinar")), False)
            Dim nome As String = CStr(disc("NomeExtenso")) & sufixo
            Dim nomeR As String = CStr(disc("NomeReduzido")) & sufixo
            Dim pkMatrizCurricular As Integer = CInt(disc("PK_MatrizCurricular"))
            ' Loads the correspondence row by matrix key; its Fk_TipoDisciplina becomes the DTO's
            ' IDTipo.
            Dim disci As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns _
                                                                          .Fk_MatrizCurricular, pkMatrizCurricular)
            ' The highest turn number is passed in two argument positions; missing Ordem, weekly
            ' load or maximum absences default to 0 and Categoria to "".
            Dim dtp As New DTODisciplinasTurma(CInt(disc("PK_Disciplina")), fkOfertaCurricular,
                                               CInt(disc("PK_MatrizCurricular")), 0, CInt(disc("Fk_GrupoOpcaoDisciplinar")), nome,
                                               nomeR,
                                               util.TryGetValue(Of Integer)(disc("Ordem"), 0),
                                               nomeProf, nrTurno, nrTurno,
                                               util.TryGetValue(Of Double)(disc("CargaHorariaSemanal"), 0),
                                               False,
                                               util.TryGetValue(Of String)(disc("Categoria"), ""),
                                               util.TryGetValue(Of Integer)(disc("MaximoFaltas"), 0)) With {
                .IDTipo = disci.Fk_TipoDisciplina
            }
            lista.Add(dtp)
        Next

        ' Lists the disciplines added to students' curricula, grouped per discipline and class.
        ' The class filter is appended as raw text after the built statement, as a HAVING clause,
        ' and the class key is supplied as a parameter. Because HAVING comes after GROUP BY, the
        ' grouped Fk_Turma column can be compared there.
        Dim sqlS As String = DB.Select(New Aggregate(Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy),
                             New Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                             New Aggregate(Disciplina.NomeReduzidoColumn, "NomeReduzido", AggregateFunction.GroupBy),
                             New Aggregate(Matricula.Fk_TurmaColumn, AggregateFunction.GroupBy)) _
                   .From(Disciplina.Schema) _
                   .InnerJoin(AdicaoCurriculoAluno.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                   .InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn) _
                   .BuildSqlStatement() &
                   " HAVING " & Matricula.Fk_TurmaColumn.QualifiedName & " = @idTurma "
        ' Runs the text through SQL.Q on the Basico provider, binding @idTurma to idTurma.
        Dim dtS As DataTable =
                SQL.Q(SubsonicProviderHelpers.Basico, sqlS, SQL.Parameter(Of Integer)("idTurma", idTurma))
        dtS.UnNullify()
        ' Every value starts at 0, "" or turn 1 and keeps that value unless a matching offer is
        ' found below.
        For Each disc As DataRow In dtS.Rows

            Dim fkOfertaCurricular As Integer = 0
            Dim pkMatrizCurricular As Integer = 0
            Dim pkGrupo As Integer = 0
            Dim mod_ As Integer = 0
            Dim cargaHorariaSemanal As Integer = 0
            Dim nomeProf As String = ""
            Dim nrTurnoT As Integer = 1
            ' Only for classes whose Fk_Ano is not 14, 15 or 16. For those three years the offer
            ' stays 0, so this discipline gets no matrix data.
            If Not tur.Fk_Ano.IsIn(14, 15, 16) Then
                Dim whereString = "Fk_Disciplina = " & CInt(disc("Pk_Disciplina"))
                ' When several offers of the class use the same discipline, the last matching row
                ' wins.
                For Each d As DataRow In dt2.Select(whereString)
                    fkOfertaCurricular = CInt(d("Pk_OfertaCurricular"))
                    pkMatrizCurricular = CInt(d("Pk_MatrizCurricular"))
                    pkGrupo = CInt(d("Fk_GrupoOpcaoDisciplinar"))
                    mod_ = util.TryGetValue(Of Integer)(d("Ordem"), 0)
                    ' CInt rounds the Double to the nearest integer, with halves going to even, so
                    ' 2.5 hours become 2 and 3.5 become 4.
                    cargaHorariaSemanal = CInt(util.TryGetValue(Of Double)(d.Try("CargaHorariaSemanal", 0), 0))
                Next
            End If

            ' With no offer found (key 0), these lookups look for offer 0.
            If htOfertaCurricularProfessores.ContainsKey(fkOfertaCurricular) Then
                nomeProf = htOfertaCurricularProfessores(fkOfertaCurricular)
            End If
            If htOfertaCurricularNumero.ContainsKey(fkOfertaCurricular) Then
                nrTurnoT = htOfertaCurricularNumero(fkOfertaCurricular)
            End If

            Dim sufixo As String = UtilService.ConstroiGrupoOpcaoDisciplinar(pkGrupo, False)
            Dim nome As String = CStr(disc("NomeExtenso")) & sufixo
            Dim nomeR As String = CStr(disc("NomeReduzido")) & sufixo
            ' The final True argument sets these added-curriculum entries apart from the matrix
            ' entries, which pass False. Categoria and maximum absences are fixed at "" and 0.
            Dim dtp As New DTODisciplinasTurma(CInt(disc("PK_Disciplina")), fkOfertaCurricular, pkMatrizCurricular,
                                               0, pkGrupo, nome, nomeR, mod_, nomeProf, nrTurnoT, nrTurnoT,
                                               cargaHorariaSemanal,
                                               False,
                                               "", 0, True)

            lista.Add(dtp)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Loads the course by key and hands its Fk_NivelEnsino to VerificaNivel, returning that result
    ''' unchanged.
    ''' </summary>
    Public Function VerificaNivelPeloCurso(ByVal pkCurso As Integer) As Dictionary(Of NivelEnsino, Boolean)
        Dim curso As New Curso(pkCurso)
        Return VerificaNivel(curso.Fk_NivelEnsino)
    End Function

End Class
End Namespace
