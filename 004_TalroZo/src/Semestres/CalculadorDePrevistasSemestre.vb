' Reads, derives and saves planned lesson counts per offering-turn (OfertaTurno) and evaluation
' period. Stored counts come from PrevistasFactory as records carrying Contagem and Bloqueado, and
' a missing record is read as 0. Counts can also be derived from a class timetable by counting
' distinct day and start-time slots. GetListaDisciplinasTurma builds Prevista/Momento objects for
' a class and marks, per period, whether the values recorded on enrolment lines (PrevistasDada)
' match the stored count. SaveData writes those objects back, and for blocked moments pushes the
' count onto every enrolment line through UpdateRegistoProfessor.
Imports System.Web
Imports InovarDal

Imports InovarDal.AlunosOrmModel
Imports InovarDal.OrmBase
Imports InovarDal.IdentOrmModel
Imports InovarDal.DataAcessFactorys
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace Semestres


Public Class CalculadorDePrevistasSemestre


    ''' <summary>
    ''' Resolves the offering-turn in two loads: the LinhaMatricula by id, then the OfertaTurno its
    ''' Fk_OfertaTurno points to.
    ''' </summary>
    Public Shared Function GetPrevistaPorIdLinhaMatricula(idLinhaMatricula As Integer) As DALENSINOBASICO.OfertaTurno

        Dim linhaMatricula = New DALENSINOBASICO.LinhaMatricula(idLinhaMatricula)
        Return New DALENSINOBASICO.OfertaTurno(linhaMatricula.Fk_OfertaTurno)

    End Function

    Public Shared Function GetPrevistaPorIdOfertaTurno(idOfertaTurno As Integer) As DALENSINOBASICO.OfertaTurno
        Return New DALENSINOBASICO.OfertaTurno(idOfertaTurno)
    End Function


    ''' <summary>
    ''' Zero ids are removed from the caller's own list, so the caller sees it changed. If ids
    ''' remain they are used directly; otherwise ids are looked up by class, subject and group.
    ''' Example: {0, 0} becomes empty and the lookup overload runs, while {0, 12} becomes {12} and
    ''' only 12 is queried.
    ''' </summary>
    Public Shared Function GetPrevista(lIdOfertaTurno As List(Of Integer), idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, periodo As Integer) As Dictionary(Of Integer, Integer)
        If lIdOfertaTurno IsNot Nothing Then
            lIdOfertaTurno.RemoveAll(Function(x) x = 0)
        End If

        If lIdOfertaTurno IsNot Nothing AndAlso lIdOfertaTurno.Any() Then

            Return GetPrevista(lIdOfertaTurno, periodo)
        Else

            Return GetPrevista(idTurma, idDisciplina, idGrupo, periodo)
        End If
    End Function

    ''' <summary>
    ''' Finds the distinct offering-turn ids for the class, subject and option group by joining
    ''' curricular matrix, curricular offering and offering-turn, then reads their counts through
    ''' the list overload.
    ''' </summary>
    Public Shared Function GetPrevista(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, periodo As Integer) As Dictionary(Of Integer, Integer)
        Dim res = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).
            From(DALENSINOBASICO.MatrizCurricular.Schema).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
            Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
            And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).
            And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo).
            ExecuteDataSet().Tables(0).Distinct(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno)


        Return GetPrevista(res, periodo)

    End Function


    ''' <summary>
    ''' Returns one entry per id with the stored count for the period, or 0 when the factory returns
    ''' no record. Duplicate ids overwrite the same key. A null list throws when iterated, so
    ''' callers must pass one.
    ''' </summary>
    Public Shared Function GetPrevista(lIdOfertaTurno As List(Of Integer), periodo As Integer) As Dictionary(Of Integer, Integer)
        Dim lPrevistas = New Dictionary(Of Integer, Integer)
        For Each ot In lIdOfertaTurno
            Dim previstasSemestral = PrevistasFactory.GetByDisciplinaAndMomento(ot, periodo)
            If previstasSemestral Is Nothing Then
                lPrevistas(ot) = 0
            Else
                lPrevistas(ot) = previstasSemestral.Contagem
            End If
        Next


        Return lPrevistas
    End Function

    ''' <summary>
    ''' Reports per offering-turn whether the per-line values for the period agree with the stored
    ''' count. Only lines whose situation is in GetSituacoesMatriculado are used. Stored counts,
    ''' lines and line values are each loaded once for all ids and then filtered in memory for each
    ''' offering.
    ''' </summary>
    Public Shared Function GetPrevistaDoProfessorIguaisAsGerais(lIdOfertaTurno As List(Of Integer), periodo As Integer) As Dictionary(Of Integer, Boolean)
        Dim lPrevistas = New Dictionary(Of Integer, Boolean)
        Dim previstasSemestral = PrevistasFactory.GetByDisciplinasAndMomento(lIdOfertaTurno, periodo)
        Dim lLinhasMatricula = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.LinhaMatricula.Schema).
            Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno).In(lIdOfertaTurno).
            And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(New UtilService().GetSituacoesMatriculado()).ExecuteAsCollection(Of DALENSINOBASICO.LinhaMatriculaCollection)()
        Dim lIdsLinhas = lLinhasMatricula.Select(Function(x) x.Pk_LinhaMatricula).Distinct()

        Dim allPrevistas = New DALENSINOBASICO.PrevistasDadaCollection().Where(DALENSINOBASICO.PrevistasDada.Columns.Fk_LinhaMatricula, SubSonic.Comparison.In, lIdsLinhas).Load()

        For Each idOfertaTurno In lIdOfertaTurno
            Dim lLinhasAux = lLinhasMatricula.Where(Function(l) l.Fk_OfertaTurno = idOfertaTurno).Select(Function(l) l.Pk_LinhaMatricula).Distinct()

            ' Distinct AulasPrevistas values among this offering's lines for the requested period.
            ' More than one distinct value means the lines disagree among themselves.
            Dim lAux = allPrevistas.Where(Function(p) lLinhasAux.Contains(p.Fk_LinhaMatricula) And p.Periodo = periodo).Select(Function(p) p.AulasPrevistas).Distinct()
            Dim prevSemestral = previstasSemestral.FirstOrDefault(Function(x) x.IdOfertaTurno = idOfertaTurno)
            ' An offering with no stored record is compared against 0.
            Dim val = If(prevSemestral Is Nothing, 0, prevSemestral.Contagem)
            ' Worked cases: values {5} with count 5 give True, {5} with count 6 give False, {5, 6}
            ' give False whatever the count, and no line values at all give True.
            If lAux.Any() Then
                If lAux.Count() > 1 Then
                    lPrevistas(idOfertaTurno) = False
                Else
                    lPrevistas(idOfertaTurno) = lAux.First() = val
                End If


            Else
                lPrevistas(idOfertaTurno) = True

            End If

        Next

        Return lPrevistas
    End Function


    ''' <summary>
    ''' True when at least one stored record for the ids and period has a positive count. Offerings
    ''' without a record, or an empty result, add nothing.
    ''' </summary>
    Public Shared Function CheckTemPrevistas(lIdOfertaTurno As List(Of Integer), periodo As Integer) As Boolean
        Dim lPrevistas = PrevistasFactory.GetByDisciplinasAndMomento(lIdOfertaTurno, periodo)

        Return lPrevistas.Any(Function(x) x.Contagem > 0)
    End Function

    ''' <summary>
    ''' True when any stored record for the ids and period is blocked. Offerings without a record
    ''' cannot make it True.
    ''' </summary>
    Public Shared Function CheckPrevistasBloqueadas(lIdOfertaTurno As List(Of Integer), periodo As Integer) As Boolean
        Dim lPrevistas = PrevistasFactory.GetByDisciplinasAndMomento(lIdOfertaTurno, periodo)

        Return lPrevistas.Any(Function(x) x.Bloqueado)
    End Function

    ''' <summary>
    ''' Derives counts from the class timetable between the two dates. Rows tied to a non-teaching
    ''' activity or a support group are dropped, then each remaining offering-turn gets the number
    ''' of distinct (Dia, HoraInicio) pairs. Example: rows Mon 08:00, Mon 08:00 and Tue 09:00 for
    ''' offering 7 give previstas(7) = 2.
    ''' </summary>
    Public Shared Function Calcula(idTurma As Integer, inicio As Date, fim As Date) As Dictionary(Of Integer, Integer)
        Dim horarioService = New EnsinoBasico.HorariosService()


        Dim res = horarioService.Get_HorarioTurma(idTurma, inicio, fim, ModalidadeDeEnsino.Regular)

        res.RemoveAll(Function(x) x.FK_ActividadeNaoLectiva <> 0 Or x.GrupoApoio <> "")

        Dim lOfertasTurno = (From h In res Select h.FK_OfertaTurno).Distinct()

        Dim previstas = New Dictionary(Of Integer, Integer)

        For Each idOfertaTurno In lOfertasTurno
            Dim lHorasAux = res.Where(Function(x) x.FK_OfertaTurno = idOfertaTurno)

            previstas(idOfertaTurno) = (From d In lHorasAux Select New With {Key d.Dia, Key d.HoraInicio}).Distinct().Count()
        Next
        Return previstas

    End Function

    ''' <summary>
    ''' Same slot count for one offering-turn over an already loaded timetable. The RemoveAll filter
    ''' changes the caller's list, so the dropped rows are gone for the caller afterwards too.
    ''' </summary>
    Public Shared Function Calcula(horario As List(Of DTOHorario), idOfertaTurno As Integer) As Integer


        horario.RemoveAll(Function(x) x.FK_ActividadeNaoLectiva <> 0 Or x.GrupoApoio <> "")

        Dim lHorasAux = horario.Where(Function(x) x.FK_OfertaTurno = idOfertaTurno)

        Return (From d In lHorasAux Select New With {Key d.Dia, Key d.HoraInicio}).Distinct().Count()

    End Function


    ''' <summary>
    ''' One offering-turn of a class with one Momento per active period. GetListaDisciplinasTurma
    ''' fills it and SaveData consumes it.
    ''' </summary>
    Public Class Prevista
        Public Property idOfertaTurno As Integer
        Public Property nomeDisciplina As String
        Public Property numTurno As Integer

        Public Property momentos As New List(Of Momento)
        Public Property idTurma As Integer
        Public Property idDisciplina As Integer
        Public Property idGrupo As Integer
        Public Property anoLetivo As Integer

    End Class

    ''' <summary>
    ''' Per-period state: id is the stored record id (0 when none was found), numero the count,
    ''' bloqueado non-zero when blocked, and iguais whether the enrolment lines match the count.
    ''' </summary>
    Public Class Momento
        Public Property id As Integer
        Public Property idMomento As Integer

        Public Property numero As Integer
        Public Property bloqueado As Integer

        Public Property iguais As Boolean



    End Class

    ''' <summary>
    ''' Builds the editing list for a class. One query returns a row per distinct subject and
    ''' offering-turn combination. For each configured period, the offerings whose line values
    ''' differ are precomputed. Then each row becomes a Prevista with one Momento per active period,
    ''' filled from the stored record.
    ''' </summary>
    Public Shared Function GetListaDisciplinasTurma(idTurma As Integer) As List(Of Prevista)
        Dim lista = New List(Of Prevista)

        Dim sql = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                            DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.NumeroColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Previstas1PColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Previstas2PColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Previstas3PColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Previstas1PBloqueadasColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Previstas2PBloqueadasColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Previstas3PBloqueadasColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Intercalares1PColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Intercalares2PColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Intercalares3PColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Intercalares1PBloqueadasColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Intercalares2PBloqueadasColumn.QualifiedName,
                                            DALENSINOBASICO.OfertaTurno.Intercalares3PBloqueadasColumn.QualifiedName,
                                            DALENSINOBASICO.Turma.Columns.AnoLectivo,
                                            DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                                            DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)

        Dim res = sql.From(DALENSINOBASICO.Turma.Schema).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
            InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
            Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma).
            ExecuteDataSet().Tables(0)


        Dim lIdsOfertaTurno = res.Distinct(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno)

        ' The class's period configuration. Its Periodos drive both the difference lookup and the
        ' Momento loop below.
        Dim dctCfg = DadosExtraTurmaFactory.GetService(AppItem.Ensino_Regular).Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)

        Dim dctPeriodoOfertasDiffs = New Dictionary(Of Integer, List(Of Integer))

        ' Periods ending in year 1900 are skipped here and again in the row loop, so every period
        ' looked up in dctPeriodoOfertasDiffs later has a key. If the two filters diverged, that
        ' lookup would throw KeyNotFoundException.
        For Each periodo In dctCfg.Periodos
            If periodo.Fim.Year = 1900 Then
                Continue For
            End If

            dctPeriodoOfertasDiffs(periodo.Id) = GetIdOfertaTurnoIfDiff(idTurma, periodo.Id)
        Next


        For Each r As DataRow In res.Rows
            Dim nomeDiscip = r.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)

            Dim idOferta = r.Try(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno, 0)
            Dim numOferta = r.Try(DALENSINOBASICO.OfertaTurno.Columns.Numero, 0)
            Dim anoLetivo = r.Try(DALENSINOBASICO.Turma.Columns.AnoLectivo, 0)
            Dim idDisciplina = r.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)
            Dim idGrupo = r.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)

            Dim oPrev = New Prevista With {.idOfertaTurno = idOferta,
                                               .nomeDisciplina = nomeDiscip,
                                               .numTurno = numOferta,
                                               .anoLetivo = anoLetivo,
                                               .idDisciplina = idDisciplina,
                                               .idGrupo = idGrupo,
                                               .idTurma = idTurma}

            For Each p In dctCfg.Periodos
                If p.Fim.Year = 1900 Then
                    Continue For
                End If
                ' One factory call per row and period. When no record exists, the Momento keeps
                ' id, numero and bloqueado at 0, and SaveData later sends Id 0.
                Dim prevista As PrevistasSemestral = PrevistasFactory.GetByDisciplinaAndMomento(idOferta, p.Id)
                Dim objAuxMomento = New Momento

                If prevista IsNot Nothing Then

                    objAuxMomento.bloqueado = CInt(prevista.Bloqueado)
                    objAuxMomento.numero = prevista.Contagem
                    objAuxMomento.id = prevista.Id
                End If
                ' iguais is False only when this offering appears among those whose line values
                ' differ from the stored count for the period.
                objAuxMomento.iguais = Not dctPeriodoOfertasDiffs(p.Id).Contains(idOferta)
                objAuxMomento.idMomento = p.Id
                oPrev.momentos.Add(objAuxMomento)

            Next

            lista.Add(oPrev)


        Next

        Return lista
    End Function

    ''' <summary>
    ''' Returns the offering-turn ids of the class where at least one enrolment line has a value for
    ''' the period that differs from the stored count of the same moment. Only matriculations in
    ''' situations 1, 8 or 6 are counted. The inner joins mean offerings with no stored record, or
    ''' no line values, are never returned. The class id and period are bound as parameters, while
    ''' table and column names are interpolated from DAL constants.
    ''' </summary>
    Public Shared Function GetIdOfertaTurnoIfDiff(idTurma As Integer, periodo As Integer) As List(Of Integer)
        Dim sql = $"select distinct ot.{DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno} from {DALENSINOBASICO.Tables.OfertaTurno} ot join {DALENSINOBASICO.Tables.LinhaMatricula} on {DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno} = {DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno} join {DALENSINOBASICO.Tables.Matricula} on {DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula} = {DALENSINOBASICO.Matricula.Columns.Pk_Matricula} join M_PrevistasSemestral ps on ot.PK_OfertaTurno = ps.IdOfertaTurno join {DALENSINOBASICO.Tables.PrevistasDada} pd on {DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula} = {DALENSINOBASICO.PrevistasDada.Columns.Fk_LinhaMatricula} and ps.Contagem <> pd.{DALENSINOBASICO.PrevistasDada.Columns.AulasPrevistas} where {DALENSINOBASICO.Matricula.Columns.Fk_Turma} = @idTurma and {DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula} in (1, 8, 6) and pd.{DALENSINOBASICO.PrevistasDada.Columns.Periodo} = @periodo and ps.IdMomento = @periodo"

        Dim res = MilaLia.Core.SQL.Q(BdItem.Ensino_Regular, sql, MilaLia.Core.SQL.Parameter("idTurma", idTurma), MilaLia.Core.SQL.Parameter("periodo", periodo))


        Return res.Distinct(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno)
    End Function

    ''' <summary>
    ''' Saves every moment of every Prevista as a stored record, reusing the id loaded earlier. When
    ''' a moment is blocked, the record is saved first and then its count is written onto each
    ''' enrolment line of the offering for that period.
    ''' </summary>
    Public Shared Sub SaveData(lista As List(Of Prevista), user As String)
        For Each p In lista

            For Each m In p.momentos


                Dim objPrevistaSemestral = New PrevistasSemestral()
                objPrevistaSemestral.Id = m.id
                objPrevistaSemestral.IdMomento = m.idMomento
                objPrevistaSemestral.IdOfertaTurno = p.idOfertaTurno
                objPrevistaSemestral.Contagem = m.numero
                objPrevistaSemestral.Bloqueado = m.bloqueado <> 0

                PrevistasFactory.SavePrevista(objPrevistaSemestral)
                If m.bloqueado <> 0 Then
                    UpdateRegistoProfessor(p, m.idMomento, m.numero, user)
                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' Makes every enrolment line of the offering hold valPrevista for the period. Existing line
    ''' records are overwritten, lines without one get a new record, and all of them are saved in
    ''' one batch. Unlike the comparison in GetPrevistaDoProfessorIguaisAsGerais, lines here are not
    ''' filtered by matriculation situation.
    ''' </summary>
    Public Shared Sub UpdateRegistoProfessor(p As Prevista, periodo As Integer, valPrevista As Integer, user As String)
        Dim lLinhas = New DALENSINOBASICO.LinhaMatriculaCollection().Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno, p.idOfertaTurno).Load()

        Dim lIds = lLinhas.Select(Function(x) x.Pk_LinhaMatricula).Distinct()
        Dim oAllMomentos = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.PrevistasDada.Schema).Where(DALENSINOBASICO.PrevistasDada.Columns.Fk_LinhaMatricula).In(lIds).And(DALENSINOBASICO.PrevistasDada.Columns.Periodo).IsEqualTo(periodo).ExecuteAsCollection(Of DALENSINOBASICO.PrevistasDadaCollection)()

        ' Lines that already have a record for the period. It is a deferred query over
        ' oAllMomentos, so it is re-evaluated on each Contains call below.
        Dim idsRegistos = From a In oAllMomentos Select a.Fk_LinhaMatricula Distinct

        For Each oPrevAComp In oAllMomentos

            oPrevAComp.AulasPrevistas = valPrevista


        Next


        For Each l In lIds

            If idsRegistos.Contains(l) Then

            Else
                Dim oPrev = New DALENSINOBASICO.PrevistasDada()
                oPrev.AulasPrevistas = valPrevista
                oPrev.Fk_LinhaMatricula = l
                oPrev.Periodo = periodo
                oAllMomentos.Add(oPrev)
            End If
        Next



        ' The user name is cut to its first 50 characters with Left before being passed to
        ' BatchSave.
        oAllMomentos.BatchSave(Left(user, 50))

    End Sub

End Class

End Namespace
