' Builds the list of class-and-subject teaching units that a professor holds in one school and
' school year, for a header listing. Both queries pick the professor's active assignments whose
' period overlaps the year (first-period start to third-period end) and whose curricular offer has
' weekly hours. The first method counts assignment rows per subject, option group, subject type
' and class, and keeps the groups with more than one. The second method lists every assignment
' row. Where the professor covers every turno of an offer, it gives that offer a negative group
' number. It then merges rows by group and calls the first method to flag joint groups that sit in
' a single class.
Option Strict On
Option Explicit On
Imports SubSonic
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout


    ''' <summary>
    ''' Returns subject/class combinations for which the professor holds more than one assignment
    ''' row in the given school and year; the second method uses it to set IsTT.
    ''' </summary>
    Public Function GetListaTurmasDisciplinasProfessorTemTodosTurnos(pkProfessor As Integer, pkEscolaTurma As Integer, anoLectivo As Integer) As IEnumerable(Of TurmaDisciplina)
        ' Loads the school-year record whose Ano column equals anoLectivo; its P1DataInicio and
        ' P3DataFim bound the date filter below.
        Dim anoLectivoQuery = New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, anoLectivo)


        ' COUNT counts joined assignment rows, not distinct offers, so a subject split into turnos
        ' 1 and 2, both taught by this professor, gives Turnos = 2. The left join keeps subjects
        ' with no type correspondence, leaving FK_TipoDisciplina empty.
        Dim query = DB.Select(
                Disciplina.Pk_DisciplinaColumn.QualifiedName & " Pk_Disciplina",
                MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " FK_TipoDisciplina",
                Turma.Pk_TurmaColumn.QualifiedName & " PK_Turma",
                "COUNT(" & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & ") Turnos") _
            .From(Disciplina.Schema) _
            .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .BuildSqlStatement _
            & " WHERE " & OfertaProfessor.Columns.Fk_Professor & " = @pkProfessor " _
            & " AND " & Turma.Columns.AnoLectivo & " = @anoLectivo " _
            & " AND " & OfertaProfessor.Columns.Inicio & " <= @P3DataFim " _
            & " AND " & OfertaProfessor.Columns.Fim & " >= @P1DataInicio " _
            & " AND " & OfertaProfessor.Columns.Activo & " <> 0" _
            & " AND " & OfertaCurricular.Columns.CargaHorariaSemanal & " > 0" _
            & " AND " & Turma.Columns.Fk_Escola & " = @pkEscolaTurma " _
            & " GROUP BY " & String.Join(", ", Disciplina.Columns.Pk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, Turma.Columns.Pk_Turma)

        ' An assignment matches when Inicio <= year end and Fim >= year start, that is, when its
        ' period overlaps the year at all. .Date drops the time part of both bounds.
        Dim dt = SQL.Q(BdItem.Basico, query, SQL.Parameter("pkProfessor", pkProfessor), _
            SQL.Parameter("anoLectivo", anoLectivo), _
        SQL.Parameter("P3DataFim", anoLectivoQuery.P3DataFim.Date), _
        SQL.Parameter("P1DataInicio", anoLectivoQuery.P1DataInicio.Date), _
        SQL.Parameter("pkEscolaTurma", pkEscolaTurma))

        ' Only groups with Turnos > 1 survive; the mapping to TurmaDisciplina is lazy and runs
        ' when the caller enumerates it.
        Return dt.Select("Turnos > 1").Select(Function(x) New TurmaDisciplina() With {.PK_Disciplina = x.Try(Of Integer)("Pk_Disciplina"), .PK_GrupoOpcaoDisciplinar = x.Try(Of Integer)("Fk_GrupoOpcaoDisciplinar"), .PK_TipoDisciplina = x.Try(Of Integer)("FK_TipoDisciplina"), .PK_Turma = x.Try(Of Integer)("PK_Turma")})
    End Function

    ''' <summary>
    ''' Returns one DTO per ungrouped assignment row, then one combined DTO per group, then one DTO
    ''' per detail of each group, tagged with its group number.
    ''' </summary>
    Public Function GetListaTurmasDisciplinasProfessorCabecalho(pkProfessor As Int32, pkEscola As Int32, anoLectivo As Int32, pkGestor As Int32) As List(Of DTOIdentificadorUnidadeLectiva)
        Dim retorno = New List(Of DTOIdentificadorUnidadeLectiva)

        Dim anoLectivoRes = (New AnoLectivoService()).Get_AnoLectivo(anoLectivo)
        Dim servicoUtil As UtilService = New UtilService()
        ' Materialised once because it is searched with Exists for every joint group in the loop
        ' below.
        Dim listaTurmasDisciplinasOrdenada As List(Of TurmaDisciplina) = GetListaTurmasDisciplinasProfessorTemTodosTurnos(pkProfessor, pkEscola, anoLectivo).ToList

        ' Same joins and filters as the count query, one row per assignment; the ORDER BY by
        ' school year, class, subject name and turno number fixes the order of ungrouped results.
        Dim query As String = DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
               Disciplina.Columns.NomeExtenso & " NomeExtenso",
                       MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                       MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                       MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                       OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                       OfertaTurno.Columns.Numero & " Numero",
                       Turma.Columns.Pk_Turma & " Pk_Turma",
                       Turma.Columns.Designacao & " Designacao",
                       Turma.Columns.Fk_Ano & " Fk_Ano",
                       Turma.Columns.Fk_Escola & " Fk_Escola",
                       OfertaProfessor.Columns.Pk_OfertaProfessor & " Pk_OfertaProfessor",
                       OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
                       OfertaProfessor.Columns.Pk_OfertaProfessor & " Pk_OfertaProfessor",
                       CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " FK_TipoDisciplina") _
               .From(Disciplina.Schema) _
               .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
               .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
               .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
               .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
               .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
               .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
               .BuildSqlStatement() _
               & " WHERE " & OfertaProfessor.Columns.Fk_Professor & " = @pkProfessor " _
               & " AND " & Turma.Columns.AnoLectivo & " = @anoLectivo " _
               & " AND " & OfertaProfessor.Columns.Inicio & " <= @P3DataFim " _
               & " AND " & OfertaProfessor.Columns.Fim & " >= @P1DataInicio " _
               & " AND " & OfertaProfessor.Columns.Activo & " <> 0" _
            & " AND " & OfertaCurricular.Columns.CargaHorariaSemanal & " > 0" _
            & " AND " & Turma.Columns.Fk_Escola & " = @pkEscola " _
                & " ORDER BY " & Turma.Columns.Fk_Ano & ", " & Turma.Columns.Designacao & ", " & Disciplina.Columns.NomeExtenso & ", " & OfertaTurno.Columns.Numero

        ' Parameters mirror the count query, with the year bounds taken from the service-loaded
        ' year record.
        Dim dt As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkProfessor", pkProfessor),
                                 SQL.Parameter("anoLectivo", anoLectivo),
                                  SQL.Parameter("P3DataFim", anoLectivoRes.P3DataFim.Date),
                                  SQL.Parameter("P1DataInicio", anoLectivoRes.P1DataInicio.Date),
                                   SQL.Parameter("pkEscola", pkEscola))

        Dim turmaService = New TurmaServiceNovoLayout()

        Dim turmaService2 = New TurmaService()
        ' Lookups are built once from the distinct keys in the result so the row loops below do no
        ' per-row queries.
        Dim hashEscolaAgrupamento = UtilService.HashEscolaAgrupamento(dt.Distinct("Fk_Escola"))
        Dim hashAnoEscolar = UtilService.HashNomeAnoEscolar(dt.Distinct("Fk_Ano"))
        Dim hashNivelEnsinoDaLista = turmaService.VerificaAnoTurmaPelasTurmas(dt.Distinct("Pk_Turma"))

        ' Loads the stored joint-class groups for every assignment in the result; the next loop
        ' adds further entries to this same collection.
        Dim hashGrupoConjuntas As GrupoAulasConjuntaCollection = DB.Select().
            From(GrupoAulasConjunta.Schema).
            Where(GrupoAulasConjunta.Columns.Fk_OfertaProfessor).
            In(dt.Distinct("Pk_OfertaProfessor")).
            ExecuteAsCollection(Of GrupoAulasConjuntaCollection)()


        ' Maps a curricular offer to the negative group number given to it, so all rows of one
        ' offer share a group.
        Dim grupoTurma As New Dictionary(Of Integer, Integer)

        For Each ro As DataRow In dt.Rows
            Dim pk_ofcurr = ro.Try(Of Integer)("Pk_OfertaCurricular")
            Dim firstotOfertaProfessor = ro.Try(Of Integer)("Pk_OfertaProfessor")
            ' Compares the offer's maximum turno count with the distinct turno numbers this
            ' professor has for it. With a maximum of 2 and rows for turnos 1 and 2, the counts
            ' match and the offer is grouped. With only turno 1, nothing happens.
            Dim numeroturnos = turmaService2.DaNumeroMaximoTurnosPelaOfertaCurricular(pk_ofcurr)

            Dim qtrows As DataRow() = dt.Select("Pk_OfertaCurricular = " & pk_ofcurr)
            Dim qtturnos = qtrows.Distinct("Numero").Count

            If numeroturnos = 1 Then
                ' Não tem que ter grupo por ser não conjunto
            ElseIf numeroturnos = qtturnos Then
                ' Skips assignments already in a group. This covers stored groups and entries
                ' added earlier in this loop, so a repeated row for the same assignment is not
                ' grouped twice.
                If hashGrupoConjuntas.Where(Function(stt) stt.Fk_OfertaProfessor = firstotOfertaProfessor).Count() > 0 Then
                    Continue For
                End If
                ' The first offer gets -99 and each new offer gets one below the current minimum.
                ' Offers met in the order 10, 20 get -99 and -100.
                If Not grupoTurma.ContainsKey(pk_ofcurr) Then
                    Dim gr_min = -99
                    If grupoTurma.Count > 0 Then gr_min = grupoTurma.Values.Min - 1
                    grupoTurma(pk_ofcurr) = gr_min
                End If
                ' The key was just ensured, so this returns the number stored for the offer.
                Dim grupoQuery = grupoTurma.Try(pk_ofcurr, -99)
                Dim conjuntas As New GrupoAulasConjunta
                conjuntas.Fk_OfertaProfessor = firstotOfertaProfessor
                conjuntas.Grupo = grupoQuery
                hashGrupoConjuntas.Add(conjuntas)
            End If
        Next

        ' Per-turno flag, looked up by Pk_OfertaTurno for each detail.
        Dim hashTurmasTeemTurno = turmaService.VerificaListaDisciplinasTeemTurno(dt.Distinct("Pk_OfertaTurno"))

        ' Holds one combined DTO per group number, stored and negative alike.
        Dim hashTurmaDisciplina As New Dictionary(Of Int32, DTOIdentificadorUnidadeLectiva)

        Dim hashGrupoDisciplinar = UtilService.HashGrupoOpcaoDisciplinar(dt.Distinct("Fk_GrupoOpcaoDisciplinar"))

        For Each r As DataRow In dt.Rows

            Dim an = hashAnoEscolar(r.Try(Of Integer)("Fk_Ano"))
            Dim ag = hashEscolaAgrupamento(r.Try(Of Integer)("Fk_Escola"))
            Dim firstotOfertaProfessor = CInt(r("Pk_OfertaProfessor"))

            Dim pk_otTurno = CInt(r("Pk_OfertaTurno"))

            ' CInt on the raw column and the dictionary lookup require the option group to be
            ' present in the row and in the lookup.
            Dim pkGrupOp As Integer = CInt(r("Fk_GrupoOpcaoDisciplinar"))
            Dim grupoDisciplinar = hashGrupoDisciplinar(pkGrupOp)
            Dim nomeDisciplina = r.Try(Of String)("NomeExtenso")
            ' An option group with abbreviation "A" turns a subject name S into "S (A)".
            If grupoDisciplinar.Abreviatura <> "" Then
                nomeDisciplina &= " (" & grupoDisciplinar.Abreviatura & ")"
            End If

            Dim _tgColection As New DTOIdentificadoresDetalhadosUnidadeLectiva(r.Try(Of Integer)("Fk_Ano"),
                                                            an.NomeAbreviadoParaTurma,
                                                            r.Try(Of Integer)("Pk_Turma"),
                                                            r.Try(Of String)("Designacao"),
                                                            r.Try(Of Integer)("Pk_Disciplina"),
                                                            pk_otTurno,
                                                            r.Try(Of Integer)("Pk_MatrizCurricular"),
                                                            pkGrupOp,
                                                            r.Try(Of Integer)("Numero"),
                                                            nomeDisciplina,
                                                            r.Try(Of Integer)("Pk_OfertaCurricular"),
                                                            firstotOfertaProfessor,
                                                            hashTurmasTeemTurno(pk_otTurno),
                                                            ag.Sigla,
                                                            r.Try(Of Integer)("FK_TipoDisciplina"), AppItem.Basico)

            Dim _dto As DTOIdentificadorUnidadeLectiva = New DTOIdentificadorUnidadeLectiva()
            ' Lazy filter over the groups of this row's assignment; it is evaluated again by the
            ' Count check after the inner loop.
            Dim conjuntas = hashGrupoConjuntas.Where(
                Function(stx)
                    Return (stx.Fk_OfertaProfessor = firstotOfertaProfessor)
                End Function)

            ' Each group this assignment belongs to receives the row's detail, so an assignment in
            ' two groups appears in both.
            For Each stgr In conjuntas
                If Not hashTurmaDisciplina.ContainsKey(stgr.Grupo) Then
                    hashTurmaDisciplina(stgr.Grupo) = New DTOIdentificadorUnidadeLectiva()
                End If
                hashTurmaDisciplina(stgr.Grupo).Grupo = stgr.Grupo
                hashTurmaDisciplina(stgr.Grupo).AddDetails(_tgColection)
                ' IsTT is computed only for a joint group whose details all share one class. It is
                ' true when the first method's list holds a matching subject/class entry.
                If Not hashTurmaDisciplina(stgr.Grupo).IsTurmaConjunta Then Continue For
                If hashTurmaDisciplina(stgr.Grupo).Detalhes.Distinct(Function(x) x.PK_Turma).Count() > 1 Then Continue For
                hashTurmaDisciplina(stgr.Grupo).IsTT = listaTurmasDisciplinasOrdenada.Exists(Function(_TGAD As TurmaDisciplina) New DTOTurmaGrupoAulasDistintas(hashTurmaDisciplina(stgr.Grupo).Detalhes).ComparaTurmaDisciplinaComHaTTuma(_TGAD))
            Next
            ' Grouped rows are represented by their group DTOs and are not added on their own.
            If conjuntas.Count > 0 Then Continue For

            _dto.AddDetails(_tgColection)
            retorno.Add(_dto)
        Next

        ' Combined group DTOs follow the ungrouped ones, in the order their group numbers were
        ' first met.
        retorno.AddRange(hashTurmaDisciplina.Values.ToList())

        'Grupo de disciplinas da mesma turma
        For Each el In hashTurmaDisciplina.Values
            ' Every detail of a group is also emitted alone, carrying the group number, so grouped
            ' rows appear both merged and individually.
            For Each _tdd In el.Detalhes
                Dim _dto As DTOIdentificadorUnidadeLectiva = New DTOIdentificadorUnidadeLectiva()
                _dto.Grupo = el.Grupo
                _dto.AddDetails(_tdd)
                retorno.Add(_dto)
            Next
        Next

        Return retorno
    End Function
End Class
End Namespace
