' Reads and writes class data for basic schooling: the meeting calendar for a momento, class lists
' filtered by year, school and academic year, and per-period class observations. Query methods
' load rows through SubSonic query builders or SQL text. They then fetch related lookups
' (teachers, rooms, classes, school-year names, schools) in batches into dictionaries through
' UtilService helpers. Display strings are built as "abbreviated year - designation", sometimes
' followed by school and course. Save methods load an entity by key, copy fields and call Save; no
' method reads or writes state held on the instance.
Option Strict Off
Imports InovarDal.IdentOrmSubSonic
Imports TalroZo.Utils
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.IdentOrmModel
Imports InovarDal.AlunosOrmModel
Imports System.Data.SqlClient
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Localization
Imports TalroZo.GLOBAL_.Enumerados
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports InovarDal.DataAcessFactorys
Imports TalroZo.GLOBAL_
Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout

#Region "Calendario de Reunioes"

    ''' <summary>
    ''' Loads every meeting of the momento, then resolves teachers, rooms, classes and year names
    ''' with four batched lookups instead of one query per row. Each meeting becomes one DTO with a
    ''' zero-padded day/month/year date and a class label "year - designation". Every room, class,
    ''' teacher and year a meeting refers to must come back from those lookups, because the
    ''' dictionaries are indexed directly.
    ''' </summary>
    Public Function DaListaCalendario(momento As Double) As List(Of DTOCalendarioReunioes)

        Dim tr As New List(Of DTOCalendarioReunioes)
        Dim c As CalendarioReunioCollection = (New CalendarioReunioCollection()).Where(DALENSINOBASICO.CalendarioReunio.Columns.Fk_CalendarioMomento, momento).Load()

        ' Presidents and secretaries go into one list, so a single lookup covers both roles.
        Dim profs = UtilService.DaIdentProfs(c.Select(Function(x) x.Fk_ProfessorPresidente).Concat(c.Select(Function(x) x.Fk_ProfessorSecretario)).ToList())
        Dim salas = UtilService.HashSala(c.Select(Function(x) x.Fk_Sala).ToList())
        Dim turmas = UtilService.HashTurma(c.Select(Function(x) x.Fk_Turma).ToList())
        ' Year keys come from the loaded classes, because a meeting stores only its class key.
        Dim anos = UtilService.HashNomeAnoEscolar(turmas.Select(Function(x) x.Value.Fk_Ano).ToList)

        For Each l As DALENSINOBASICO.CalendarioReunio In c
            Dim t = turmas(l.Fk_Turma)
            Dim a = anos(t.Fk_Ano)

            tr.Add(
                New DTOCalendarioReunioes(l.Pk_CalendarioReunioes, l.Data.To_ddmmyyyy_ZeroPadded(), l.HoraInicio, l.HoraTermo, l.Fk_Sala, salas(l.Fk_Sala).Abreviatura, l.Fk_Turma, a.NomeAbreviadoParaTurma + " - " + t.Designacao, l.Fk_ProfessorPresidente, profs(l.Fk_ProfessorPresidente).Nome, l.Fk_ProfessorSecretario, profs(l.Fk_ProfessorSecretario).Nome, l.Fk_CalendarioMomento, l.Encerrada))
        Next

        Return tr
    End Function

    ''' <summary>
    ''' Constructing the record with the DTO key loads the existing meeting, so the same call
    ''' updates it or inserts when no row has that key. It returns the key after Save, which for an
    ''' insert is the newly assigned one. Encerrada is not copied here, so an update keeps its
    ''' stored value.
    ''' </summary>
    Public Function GravaCalendarioReuniao(reuniao As DTOCalendarioReunioes, user As String, ip As String) As Integer
        Dim calendarioReuniao = New DALENSINOBASICO.CalendarioReunio(reuniao.PK_CalendarioReunioes)

        ' CDate converts the DTO value to a Date. For text it follows the current culture's date
        ' order, while DaListaCalendario emits day/month/year.
        calendarioReuniao.Data = CDate(reuniao.Data)
        calendarioReuniao.Fk_ProfessorPresidente = reuniao.FK_ProfessorPresidente
        calendarioReuniao.Fk_ProfessorSecretario = reuniao.FK_ProfessorSecretario
        calendarioReuniao.Fk_Sala = reuniao.FK_Sala
        calendarioReuniao.Fk_Turma = reuniao.FK_Turma
        calendarioReuniao.HoraInicio = reuniao.HoraInicio
        calendarioReuniao.HoraTermo = reuniao.HoraTermo
        calendarioReuniao.Fk_CalendarioMomento = reuniao.FkMomento

        ' The audit value passed to Save is built from user and ip, with the ModifiedBy column's
        ' maximum length handed to the builder.
        calendarioReuniao.Save(UtilService.BuildBySubSonic(user, ip, DALENSINOBASICO.CalendarioReunio.ModifiedByColumn.MaxLength))

        Return calendarioReuniao.Pk_CalendarioReunioes
    End Function

    ''' <summary>
    ''' Deletes by key directly; there is no load or existence check first.
    ''' </summary>
    Public Sub ApagaCalendarioReuniao(pk As Integer)
        DALENSINOBASICO.CalendarioReunio.Delete(pk)
    End Sub

#End Region


    ''' <summary>
    ''' Returns a table with columns Pk_Turma and Turma for the academic year, using two query
    ''' shapes. When pkAno is 8, classes are matched by the level on their enrolments
    ''' (Matricula.Fk_Nivel) rather than by the class's own year. Grouping by key and designation
    ''' then collapses one row per enrolment into one row per class. Only the other branch sorts by
    ''' designation.
    ''' </summary>
    Public Function DaListaTurmasAno(pkAno As Integer, anoLectivo As Integer) As DataTable

        If pkAno = 8 Then
            ''Apresenta todas as turmas com Aluns No Ano selecionado
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Pk_TurmaColumn.Group("Pk_Turma"), DALENSINOBASICO.Turma.DesignacaoColumn.Group("Turma")) _
                                 .From(DALENSINOBASICO.Turma.Schema) _
                                 .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                 .Where(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(pkAno) _
                                 .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                 .ExecuteDataSet().Tables(0)
        Else
            Return DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, "Pk_Turma", AggregateFunction.GroupBy), New Aggregate(DALENSINOBASICO.Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy)) _
                                 .From(DALENSINOBASICO.Turma.Schema) _
                                 .Where(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(pkAno) _
                                 .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                 .OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao) _
                                 .ExecuteDataSet().Tables(0)
        End If

    End Function

    ''' <summary>
    ''' Keeps classes whose year is among the values ForXtoY(9, 16) returns, sorted by year then
    ''' designation. Each class key maps to "abbreviated year - designation".
    ''' </summary>
    Public Function DaListaTurmas5Ao12Ano(anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim result As New Dictionary(Of Integer, String)
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Designacao & " Designacao", DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano", DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma") _
                                 .From(DALENSINOBASICO.Turma.Schema) _
                                 .Where(DALENSINOBASICO.Turma.Columns.Fk_Ano).In(New UtilService().ForXtoY(9, 16)) _
                                 .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                 .OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano).OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao).ExecuteDataSet().Tables(0)


        ' Year names are fetched once for the distinct years in the result, not once per row.
        Dim anosEscolares = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))

        For Each dr As DataRow In dt.Rows
            Dim pkAno As Integer = dr.Try(Of Integer)("Fk_Ano")
            result(dr.Try(Of Integer)("Pk_Turma")) = anosEscolares(pkAno).NomeAbreviadoParaTurma + " - " + dr.Try(Of String)("Designacao")
        Next

        Return result
    End Function

    ''' <summary>
    ''' Same labelling as DaListaTurmas5Ao12Ano, but covers every class of the academic year with no
    ''' year filter.
    ''' </summary>
    Public Function DaListaTurmas(anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim result As New Dictionary(Of Integer, String)
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Designacao & " Designacao", DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano", DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma") _
                                 .From(DALENSINOBASICO.Turma.Schema) _
                                 .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                 .OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano).OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao).ExecuteDataSet().Tables(0)

        Dim anosEscolares = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))

        For Each dr As DataRow In dt.Rows
            Dim pkAno As Integer = dr.Try(Of Integer)("Fk_Ano")
            result(dr.Try(Of Integer)("Pk_Turma")) = anosEscolares(pkAno).NomeAbreviadoParaTurma + " - " + dr.Try(Of String)("Designacao")
        Next

        Return result
    End Function


    ''' <summary>
    ''' Has two sources. With no momento, it reads one of three fixed period columns on the class,
    ''' and a periodo outside 1 to 3 falls through to the empty string at the end. With a momento,
    ''' it looks up the observation record for the class and momento Id and returns empty when none
    ''' exists.
    ''' </summary>
    Public Shared Function GetObservacoesTurma(pkTurma As Integer, periodo As Integer, momento As OrganizacaoPeriodo) As String

        If momento Is Nothing Then
            Dim t As New DALENSINOBASICO.Turma(pkTurma)
            Dim S As New UtilService

            Select Case periodo
                Case 1 : Return S.TryGetValue(t.Observacao1Periodo, "")
                Case 2 : Return S.TryGetValue(t.Observacao2Periodo, "")
                Case 3 : Return S.TryGetValue(t.Observacao3Periodo, "")
            End Select
        Else
            Dim o As ObsTurmaMomento = ObsTurmaMomentoFactory.GetByTurmaAndMomento(pkTurma, momento.Id)
            If o Is Nothing Then Return String.Empty

            Return o.Observacao
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Always returns three entries: index 0 to 2 hold periods 1 to 3, with TryGetValue supplying
    ''' "" as the default.
    ''' </summary>
    Public Function DaListaObservacoesTurma(pkTurma As Integer) As List(Of String)
        Dim t As New DALENSINOBASICO.Turma(pkTurma)
        Dim s As New UtilService
        Dim r As New List(Of String)

        r.Add(s.TryGetValue(t.Observacao1Periodo, ""))
        r.Add(s.TryGetValue(t.Observacao2Periodo, ""))
        r.Add(s.TryGetValue(t.Observacao3Periodo, ""))

        Return r
    End Function

    Public Sub GravaObservacoesTurma(pkTurma As Integer, obs1p As String, obs2p As String, obs3p As String)
        Dim t As New DALENSINOBASICO.Turma(pkTurma)
        ' A key with no row leaves the entity new, so returning here avoids creating a class just
        ' to hold observations.
        If t.IsNew Then Return

        t.Observacao1Periodo = obs1p
        t.Observacao2Periodo = obs2p
        t.Observacao3Periodo = obs3p
        t.Save()
    End Sub


    ''' <summary>
    ''' Joins class to curricular offer, matrix and course, so classes without an offer are left
    ''' out. A class linked to several courses yields several rows, and the last one written wins in
    ''' the dictionary. Labels read "year - designation / school / suffix". The suffix is the course
    ''' DecretoLei, or the course name when the class is flagged CEF or Secundario. Only the listed
    ''' Fk_Ano values are included.
    ''' </summary>
    Public Function DaListaTurmasComCursoEscolaParaMigracaoForaCiclos(anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim result As New Dictionary(Of Integer, String)

        Using dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma", DALENSINOBASICO.Turma.Columns.Designacao & " Designacao", DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano", DALENSINOBASICO.Curso.Columns.Nome & " Nome", DALENSINOBASICO.Curso.Columns.DecretoLei & " DecretoLei", DALENSINOBASICO.Turma.Fk_EscolaColumn.QualifiedName & " Fk_Escola").From(DALENSINOBASICO.Turma.Schema).InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.Turma.Columns.Fk_Ano).In(5, 9, 11, 18, 20, 21, 23).ExecuteDataSet().Tables(0)
            Dim hashAnosEscolares As Dictionary(Of Integer, NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))
            Dim hashEscolas As Dictionary(Of Integer, EscolasAgrupamento) = UtilService.HashEscolaAgrupamento(dt.Distinct(Of Integer)("Fk_Escola"))
            ' Builds one map per class of NivelEnsino flags. The .Item reads below need both the
            ' CEF and Secundario keys present for every class.
            Dim hashAnosTurmas As Dictionary(Of Integer, Dictionary(Of NivelEnsino, Boolean)) = VerificaAnoTurmaPelasTurmas(dt.Distinct(Of Integer)("Pk_Turma"))

            For Each dr As DataRow In dt.Rows
                Dim niveisTurma As Dictionary(Of NivelEnsino, Boolean) = hashAnosTurmas(dr.Try(Of Integer)("Pk_Turma"))
                Dim decretolei As String = dr.Try(Of String)("DecretoLei")

                If niveisTurma.Item(NivelEnsino.CEF) OrElse niveisTurma.Item(NivelEnsino.Secundario) Then
                    decretolei = dr.Try(Of String)("Nome")
                End If

                result(dr.Try(Of Integer)("Pk_Turma")) = hashAnosEscolares(dr.Try(Of Integer)("Fk_Ano")).NomeAbreviadoParaTurma + " - " + dr.Try(Of String)("Designacao") + " / " + hashEscolas(dr.Try(Of Integer)("Fk_Escola")).NomeEscola + " / " + decretolei
            Next
        End Using

        Return result
    End Function


    ''' <summary>
    ''' Every row shares the same school and year, so each of their names is loaded once, outside
    ''' the loop. Values read "year - designation / school".
    ''' </summary>
    Public Function DaListaTurmas(pkEscAgrp As Integer, pkAno As Integer, anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim result As New Dictionary(Of Integer, String)

        Using dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma", DALENSINOBASICO.Turma.Columns.Designacao & " Designacao") _
                        .From(DALENSINOBASICO.Turma.Schema) _
                        .Where(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(pkAno) _
                        .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                        .And(DALENSINOBASICO.Turma.Columns.Fk_Escola).IsEqualTo(pkEscAgrp) _
                        .ExecuteDataSet().Tables(0)

            Dim esc As New EscolasAgrupamento(pkEscAgrp)
            Dim ano As New NomeAnoEscolar(pkAno)

            For Each dr As DataRow In dt.Rows
                result(dr.Try(Of Integer)("Pk_Turma")) = ano.NomeAbreviadoParaTurma + " - " + dr.Try(Of String)("Designacao") + " / " + esc.NomeEscola
            Next
        End Using

        Return result
    End Function


    Public Function DaListaTurmasPk_Designacao(pkEscola As Integer, pkAno As Integer, anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim result As New Dictionary(Of Integer, String)
        ' Expands pkEscola into a list of school records. Classes in any of their keys match, and
        ' the values are bare designations.
        Dim escolas = (New GLOBAL_.EscolaService()).DaListaEscolaAgrupamento(pkEscola, True)


        Using dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma", DALENSINOBASICO.Turma.Columns.Designacao & " Designacao") _
           .From(DALENSINOBASICO.Turma.Schema) _
           .Where(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(pkAno) _
           .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
           .And(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(escolas.Select(Function(x) x.Pk_EscolaAgrupamento)) _
           .ExecuteDataSet().Tables(0)

            For Each dr As DataRow In dt.Rows
                result(dr.Try(Of Integer)("Pk_Turma")) = dr.Try(Of String)("Designacao")
            Next
        End Using

        Return result
    End Function

    ''' <summary>
    ''' The builder produces only SELECT, FROM and the joins. The WHERE and ORDER BY are appended as
    ''' text, with the school and academic year passed as parameters. ISNULL makes a missing
    ''' TransitaAno count as 0, so those enrolments are included. Joining LinhaMatricula keeps only
    ''' enrolments that have lines, and levels 14, 15 and 16 are excluded. The result maps each
    ''' level key to its abbreviated name.
    ''' </summary>
    Public Function DaListaAnosAlunosNaoTransitam(pkEscAgrp As Integer, anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim result As New Dictionary(Of Integer, String)

        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                          DALENSINOBASICO.DB.Select("DISTINCT " + DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " Fk_Ano") _
                    .From(DALENSINOBASICO.Matricula.Schema) _
                    .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                    .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                    .BuildSqlStatement() _
                    + " WHERE " + DALENSINOBASICO.Turma.Columns.Fk_Escola + " = @pkEscAgrp " _
                    + " AND " + DALENSINOBASICO.Turma.Columns.AnoLectivo + " = @anoLectivo " _
                    + " AND ISNULL(" + DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno + ", 0) = 0" _
                    + " AND " + DALENSINOBASICO.Matricula.Columns.Fk_Nivel + " NOT IN " + UtilService.BuildIN(New Integer() {14, 15, 16}, "") _
                    + " ORDER BY " + DALENSINOBASICO.Matricula.Columns.Fk_Nivel _
                    , SQL.Parameter(Of Integer)("pkEscAgrp", pkEscAgrp) _
                    , SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))

            Dim anosEscolares = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))

            For Each dr As DataRow In dt.Rows
                Dim pkAno As Integer = dr.Try(Of Integer)("Fk_Ano")
                Dim ano As NomeAnoEscolar = anosEscolares(pkAno)
                ' Keys use the looked-up record's own primary key, which the lookup is expected to
                ' match with Fk_Ano, so repeated levels collapse into one entry.
                result(ano.Pk_NomeAnoEscolar) = ano.NomeAbreviadoParaTurma
            Next
        End Using

        Return result
    End Function

End Class
End Namespace
