' Builds in-memory lookups that let callers check, slot by slot, whether a ProfessorSumario record
' or a teacher absence exists. LookupSumarios runs one query for a date range, against either the
' EnsinoBasico or the Profissional database. It indexes every row under a '#'-joined composite
' key, once with the teacher id and once with teacher 0. The three absence lookups load rows from
' PresencaService and keep only their keys in a HashSet. Matching is exact string equality, so
' callers must pass the same field values and hour formats that the database rows carry.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports TalroZo.EnsinoBasico.Aluno
Imports TalroZo.EnsinoBasico.PresencasProfessor
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports PROF = BriteRix.DAL


Namespace GLOBAL_.MonitorizacaoSumarios

''' <summary>
''' Instances come only from InitRegular or InitProfissional, because the constructor is private;
''' each instance is a read-only snapshot of one query.
''' </summary>
Public Class LookupSumarios
#Region "Internal Vars"

    ''' <summary>
    ''' Maps a composite slot key to the SumarioSimples first loaded for it; each row can contribute
    ''' two entries, one keyed by its teacher and one keyed by teacher 0.
    ''' </summary>
    Private _hash As Dictionary(Of String, SumarioSimples)

#End Region 'Internal Vars

#Region "Constructors"

    ''' <summary>
    ''' Reads each column with the default passed to Try, then registers the row under both keys.
    ''' Later rows never overwrite earlier ones, so the row order of the query decides which record
    ''' a key returns.
    ''' </summary>
    Private Sub New(dtSumarios As DataTable)
        _hash = New Dictionary(Of String, SumarioSimples)()

        For Each r As DataRow In dtSumarios.Rows
            Dim idProfessor = r.Try("ProfessorId", 0)
            Dim dia = r.Try(Of DateTime)("Dia", DateTime.MinValue)
            Dim horaInicio = r.Try("HoraInicio")
            Dim horaTermo = r.Try("HoraTermo")
            Dim idTurma = r.Try("TurmaId", 0)
            Dim idDisciplina = r.Try("DisciplinaId", 0)
            Dim turno = r.Try("Turno", 0)
            Dim idGrupo = r.Try("GrupoOpcaoId", 0)
            Dim idTipoD = r.Try("TipoDisciplinaId", 0)
            ' The same SumarioSimples object is shared by both keys built for this row.
            Dim s = New SumarioSimples(r)

            'Não verifica tanto para o professor para a área de consulta
            Dim key = GetKey(idProfessor, dia, horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno)

            ' A duplicate key is skipped instead of throwing, which matters because the joins can
            ' return the same slot more than once.
            If Not _hash.ContainsKey(key) Then _hash.Add(key, s)

            ' Teacher-agnostic key. If teachers 12 and 15 both have rows for one slot, "12#…" and
            ' "15#…" are both stored, while "0#…" points only to whichever row came first.
            Dim key2 = GetKey(0, dia, horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno)

            If Not _hash.ContainsKey(key2) Then _hash.Add(key2, s)
        Next
    End Sub

#End Region 'Constructors

#Region "Methods"

    ''' <summary>
    ''' Builds the key by joining the nine values with '#'; integers become their decimal text and
    ''' the day is formatted by ToSqlDate. Example: teacher 12, turma 3, disciplina 7, group 0, tipo
    ''' 0, turno 1 gives "12#&lt;date&gt;#08:30#09:20#3#7#0#0#1". The turno parameter is a String
    ''' here, while callers pass an Integer.
    ''' </summary>
    Private Function GetKey(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idGrupo As Integer, idTipoD As Integer, turno As String) As String
        Return String.Join("#", New String() {idProfessor, dia.ToSqlDate(), horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno})
    End Function

    ''' <summary>
    ''' True only if this exact tuple was loaded. Hour strings must match the stored text character
    ''' for character, so "8:30" and "08:30" are different keys.
    ''' </summary>
    Public Function TemSumario(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idGrupo As Integer, idTipoD As Integer, turno As Integer) As Boolean

        Dim key = GetKey(idProfessor, dia, horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno)

        Return _hash.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Uses teacher 0, so it matches the teacher-agnostic entries added for every row and answers
    ''' whether any teacher has a record for the slot.
    ''' </summary>
    Public Function TemSumario(dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idGrupo As Integer, idTipoD As Integer, turno As Integer) As Boolean

        Return TemSumario(0, dia, horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno)
    End Function

    ''' <summary>
    ''' Returns the stored record, or Nothing through Try's default when the key is absent.
    ''' </summary>
    Public Function GetSumario(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idGrupo As Integer, idTipoD As Integer, turno As Integer) As SumarioSimples

        Dim key = GetKey(idProfessor, dia, horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno)

        Return _hash.Try(key, Nothing)
    End Function

    ''' <summary>
    ''' Teacher-agnostic form of GetSumario; it returns the first row loaded for the slot, whatever
    ''' its teacher.
    ''' </summary>
    Public Function GetSumario(dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idGrupo As Integer, idTipoD As Integer, turno As Integer) As SumarioSimples

        Return GetSumario(0, dia, horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno)
    End Function

    ''' <summary>
    ''' Distinct is needed because each record sits under at least two keys, and join duplicates can
    ''' repeat the same Id.
    ''' </summary>
    Public Function GetIds() As List(Of Int32)
        Return _hash.Values.Select(Function(x) x.Id).Distinct().ToList()
    End Function

    ''' <summary>
    ''' The left join to ProfessorPresenteSumario can yield one row per linked teacher, which gives
    ''' one teacher-specific key per teacher for the same record. The left join to
    ''' CorrespondenciaTipoDisciplinasSecundario supplies TipoDisciplinaId when a match exists.
    ''' </summary>
    Public Shared Function InitRegular(dataInicio As DateTime, dataTermo As DateTime, idsTurmas As List(Of Integer), idsDisciplinas As List(Of Integer)) As LookupSumarios
        Dim u As New UtilService
        Dim sql As String = DB.Select(
            ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & " Id",
            ProfessorSumario.SemNumeracaoColumn.QualifiedName & " SemNumeracao",
            ProfessorSumario.DescricaoSumarioColumn.QualifiedName & " Descricao",
            ProfessorSumario.Fk_TurmaColumn.QualifiedName & " TurmaId",
             ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " DisciplinaId",
            ProfessorSumario.DataSumarioColumn.QualifiedName & " Dia",
                                     ProfessorSumario.HoraInicioColumn.QualifiedName & " HoraInicio",
            ProfessorSumario.HoraTermoColumn.QualifiedName & " HoraTermo",
            ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " ProfessorId",
              OfertaTurno.NumeroColumn.QualifiedName & " Turno",
              MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " GrupoOpcaoId",
              CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " TipoDisciplinaId"
         ).From(ProfessorSumario.Schema) _
          .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
          .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
          .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
          .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
          .LeftOuterJoin(ProfessorPresenteSumario.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn) _
          .BuildSqlStatement()

        ' The date range is passed as parameters. Rows without a turma (null or 0) are excluded,
        ' so every loaded key has a positive turma.
        sql &= " WHERE " & u.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "dataInicio", "dataTermo") _
        & " AND ISNULL(" & ProfessorSumario.Fk_TurmaColumn.QualifiedName & ", 0) > 0"

        ' An empty list adds no condition, so it means "all turmas" or "all disciplinas", not
        ' "none".
        If idsTurmas.Any() Then sql &= $" AND ({ProfessorSumario.Fk_TurmaColumn.QualifiedName} Is Not NUll AND {ProfessorSumario.Fk_TurmaColumn.QualifiedName} IN ({ idsTurmas.ToCsv() }))"
        If idsDisciplinas.Any() Then sql &= $" AND ({ProfessorSumario.Fk_DisciplinaColumn.QualifiedName} Is Not NUll AND {ProfessorSumario.Fk_DisciplinaColumn.QualifiedName} IN ({ idsDisciplinas.ToCsv() }))"

        ' Both bounds are reduced to their Date part before being bound as parameters.
        Dim table = Q(BdItem.EnsinoBasico, sql, Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))

        Return New LookupSumarios(table)
    End Function

    ''' <summary>
    ''' Joins two SELECTs with UNION. sqlBase reaches the curriculum matrix through the record's
    ''' OfertaTurno. sqlTestes reaches it through the record's disciplina and turma, and keeps only
    ''' records whose OfertaTurno is 0. Every column is wrapped in ISNULL, and TipoDisciplinaId is
    ''' the constant 0, so keys from this database always end in "#0#&lt;turno&gt;".
    ''' </summary>
    Public Shared Function InitProfissional(dataInicio As DateTime, dataTermo As DateTime, idsOfertasCurriculares As List(Of Int32), idProfessorOpcional As Int32) As LookupSumarios
        Dim u As New UtilService
        Dim sqlBase As String = DB.Select(
            "ISNULL(" & PROF.ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & ", 0)" & " Id",
            "ISNULL(" & PROF.ProfessorSumario.SumarioNaoNumeradoColumn.QualifiedName & ", 0)" & " SemNumeracao",
            "ISNULL(CAST(" & PROF.ProfessorSumario.DescricaoSumarioColumn.QualifiedName & " as Varchar(MAX)), '')" & " Descricao",
            "ISNULL(" & PROF.ProfessorSumario.Fk_TurmaColumn.QualifiedName & ", 0)" & " TurmaId",
            "ISNULL(" & PROF.ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & ", 0)" & " DisciplinaId",
            PROF.ProfessorSumario.DataSumarioColumn.QualifiedName & " Dia",
            "ISNULL(" & PROF.ProfessorSumario.HoraInicioColumn.QualifiedName & ", '')" & " HoraInicio",
            "ISNULL(" & PROF.ProfessorSumario.HoraFimColumn.QualifiedName & ", '')" & " HoraTermo",
            "ISNULL(" & PROF.ProfessorSumario.Fk_ProfessorColumn.QualifiedName & ", 0)" & " ProfessorId",
              "ISNULL(" & PROF.OfertaTurno.NumeroColumn.QualifiedName & ", 0)" & " Turno",
              "ISNULL(" & PROF.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & ", 0)" & " GrupoOpcaoId",
              "0" & " TipoDisciplinaId"
        ).From(PROF.ProfessorSumario.Schema) _
          .InnerJoin(PROF.OfertaTurno.Pk_OfertaTurnoColumn, PROF.ProfessorSumario.Fk_OfertaTurnoColumn) _
          .InnerJoin(PROF.OfertaCurricular.Pk_OfertaCurricularColumn, PROF.OfertaTurno.Fk_OfertaCurricularColumn) _
          .InnerJoin(PROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, PROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
          .InnerJoin(PROF.MatrizCurricular.Pk_MatrizCurricularColumn, PROF.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
          .BuildSqlStatement()

        ' Turno is fixed at 0 in this half. The condition appended after BuildSqlStatement comes
        ' before any WHERE, so it acts as an extra join condition that ties the OfertaCurricular
        ' to the record's own turma.
        Dim sqlTestes As String = PROF.DB.Select(
            "ISNULL(" & PROF.ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & ", 0)" & " Id",
            "ISNULL(" & PROF.ProfessorSumario.SumarioNaoNumeradoColumn.QualifiedName & ", 0)" & " SemNumeracao",
            "ISNULL(CAST(" & PROF.ProfessorSumario.DescricaoSumarioColumn.QualifiedName & " as Varchar(MAX)), '')" & " Descricao",
            "ISNULL(" & PROF.ProfessorSumario.Fk_TurmaColumn.QualifiedName & ", 0)" & " TurmaId",
            "ISNULL(" & PROF.ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & ", 0)" & " DisciplinaId",
            PROF.ProfessorSumario.DataSumarioColumn.QualifiedName & " Dia",
            "ISNULL(" & PROF.ProfessorSumario.HoraInicioColumn.QualifiedName & ", '')" & " HoraInicio",
            "ISNULL(" & PROF.ProfessorSumario.HoraFimColumn.QualifiedName & ", '')" & " HoraTermo",
            "ISNULL(" & PROF.ProfessorSumario.Fk_ProfessorColumn.QualifiedName & ", 0)" & " ProfessorId",
              "0 Turno",
                            "ISNULL(" & PROF.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & ", 0)" & " GrupoOpcaoId",
              "0" & " TipoDisciplinaId"
        ).From(PROF.ProfessorSumario.Schema) _
          .InnerJoin(PROF.MatrizCurricular.Fk_DisciplinaColumn, PROF.ProfessorSumario.Fk_DisciplinaColumn) _
          .InnerJoin(PROF.DistribuicaoCurricular.Fk_MatrizCurricularColumn, PROF.MatrizCurricular.Pk_MatrizCurricularColumn) _
          .InnerJoin(PROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn, PROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn) _
          .BuildSqlStatement() &
          " AND " & PROF.OfertaCurricular.Fk_TurmaColumn.QualifiedName &
          " = " & PROF.ProfessorSumario.Fk_TurmaColumn.QualifiedName & vbNewLine

        ' The same WHERE text is appended to both halves of the UNION, so the date range and the
        ' positive-turma rule apply to each.
        Dim sqlWheres As String = " WHERE " & u.SQLIsBetweenParam(PROF.ProfessorSumario.Columns.DataSumario, "dataInicio", "dataTermo") & vbNewLine &
            " AND ISNULL(" & PROF.ProfessorSumario.Fk_TurmaColumn.QualifiedName & ", 0) > 0"

        ' The offer filter is added only when a teacher id above 0 is given and the list holds at
        ' least one positive id; a Nothing list evaluates to False. Example: teacher 5 with {0,
        ' 14, 22} adds "IN (14,22)". Teacher 0 adds no filter, whatever the list holds.
        If idProfessorOpcional > 0 AndAlso (idsOfertasCurriculares?.Any(Function(x) x > 0)).GetValueOrDefault() Then
            sqlWheres &= " AND " & PROF.OfertaCurricular.Columns.Pk_OfertaCurricular & " IN (" &
                idsOfertasCurriculares.FindAll(Function(x) x > 0).ToCsv() & ")"
        End If

        ' The extra "OfertaTurno = 0" condition follows only the second sqlWheres, so it restricts
        ' just the discipline-based half. UNION also removes rows that are identical across the
        ' two halves.
        Dim table = Q(BdItem.Profissional, sqlBase & sqlWheres & vbNewLine & " UNION " & vbNewLine & sqlTestes & sqlWheres & vbNewLine & " AND " & PROF.ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = 0", Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))

        Return New LookupSumarios(table)
    End Function

#End Region 'Methods

End Class


''' <summary>
''' Holds only the keys of support-group absences, so a lookup answers yes or no and carries no row
''' data.
''' </summary>
Public Class LookupFaltasProfessorApoios
#Region "Internal Vars"

    Private _hash As HashSet(Of String)

#End Region 'Internal Vars

#Region "Constructors"

    ''' <summary>
    ''' idProfessor is passed straight to PresencaService, and the default 0 is forwarded unchanged.
    ''' </summary>
    Public Sub New(dataInicio As Date, dataTermo As Date, app As AppItem, Optional idProfessor As Integer = 0)
        _hash = New HashSet(Of String)()
        Dim dt = PresencaService.ListarFaltasApoioParaMonitorizacaoSumarios(dataInicio, dataTermo, app, idProfessor)

        For Each r As DataRow In dt.Rows
            ' The day is read from the DiaAsDate column. GrupoApoio is kept as text, so it must
            ' match the caller's string exactly.
            Dim key = GetKey(r.Try("ProfessorId", 0), r.Try(Of DateTime)("DiaAsDate", Nothing), r.Try("HoraInicio"), r.Try("HoraTermo"), r.Try("GrupoApoio"))

            ' Duplicate absence rows collapse into one key.
            If Not _hash.Contains(key) Then _hash.Add(key)
        Next
    End Sub

#End Region 'Constructors

#Region "Methods"

    ''' <summary>
    ''' Five-part key: teacher, day, start hour, end hour, support group.
    ''' </summary>
    Private Function GetKey(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, grupoApoio As String) As String
        Return String.Join("#", New String() {idProfessor, dia.ToSqlDate(), horaInicio, horaTermo, grupoApoio})
    End Function

    ''' <summary>
    ''' Exact match on all five parts; there is no teacher-agnostic fallback as there is in
    ''' LookupSumarios.
    ''' </summary>
    Public Function TemFalta(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, grupoApoio As String) As Boolean
        Dim key = GetKey(idProfessor, dia, horaInicio, horaTermo, grupoApoio)

        Return _hash.Contains(key)
    End Function

#End Region 'Methods

End Class

''' <summary>
''' Serve para assinalar faltas de professores atividades não letivos em sumário
''' </summary>
Public Class LookupFaltasProfessorNaoLetivas
#Region "Internal Vars"

    Private _hash As HashSet(Of String)

#End Region 'Internal Vars

#Region "Constructors"

    ''' <summary>
    ''' Same loading pattern as the support lookup, but built from the non-teaching activity absence
    ''' list.
    ''' </summary>
    Public Sub New(dataInicio As Date, dataTermo As Date, app As AppItem, Optional idProfessor As Integer = 0)
        _hash = New HashSet(Of String)()
        Dim dt = PresencaService.ListarFaltasAtividadeNaoLetivasParaMonitorizacaoSumarios(dataInicio, dataTermo, app, idProfessor)

        For Each r As DataRow In dt.Rows

            ' The key adds turma, disciplina and the activity id. The activity id is read without
            ' a default and then passed to GetKey's Integer parameter.
            Dim key = GetKey(r.Try("ProfessorId", 0), r.Try(Of DateTime)("DiaAsDate", Nothing), r.Try("HoraInicio"), r.Try("HoraTermo"), r.Try("TurmaId", 0), r.Try("DisciplinaId", 0), r.Try("ActividadeNaoLectivaId"))

            If Not _hash.Contains(key) Then _hash.Add(key)
        Next
    End Sub

#End Region 'Constructors

#Region "Methods"

    Private Function GetKey(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idAtividadeNaoLetiva As Integer) As String
        ' Seven-part key in this fixed order; TemFalta must build it identically to find a match.
        Return String.Join("#", New String() {idProfessor, dia.ToSqlDate(), horaInicio, horaTermo, idTurma, idDisciplina, idAtividadeNaoLetiva})
    End Function

    Public Function TemFalta(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idAtividadeNaoLetiva As Integer) As Boolean

        Dim key = GetKey(idProfessor, dia, horaInicio, horaTermo, idTurma, idDisciplina, idAtividadeNaoLetiva)

        Return _hash.Contains(key)
    End Function

#End Region 'Methods

End Class


''' <summary>
''' The key layout mirrors LookupSumarios (teacher, day, hours, turma, disciplina, group, tipo,
''' turno), so one slot tuple can be checked against both a record and an absence.
''' </summary>
Public Class LookupFaltasProfessor
#Region "Internal Vars"

    Private _hash As HashSet(Of String)

#End Region 'Internal Vars

#Region "Constructors"

    Public Sub New(dataInicio As Date, dataTermo As Date, app As AppItem, Optional idProfessor As Integer = 0)
        _hash = New HashSet(Of String)()
        Dim dt = PresencaService.ListarFaltasParaMonitorizacaoSumarios(dataInicio, dataTermo, app, idProfessor)

        For Each r As DataRow In dt.Rows
            ' Negative group ids are stored as 0. Example: an absence row with GrupoOpcaoId -4 is
            ' stored under group 0, which is what the fallback in the flagged TemFalta relies on.
            Dim gId = r.Try("GrupoOpcaoId", 0)
            If gId < 0 Then gId = 0

            Dim key = GetKey(r.Try("ProfessorId", 0), r.Try(Of DateTime)("DiaAsDate", Nothing), r.Try("HoraInicio"), r.Try("HoraTermo"), r.Try("TurmaId", 0), r.Try("DisciplinaId", 0), gId, r.Try("TipoDisciplinaId", 0), r.Try("Turno", 0))

            If Not _hash.Contains(key) Then _hash.Add(key)
        Next
    End Sub

#End Region 'Constructors

#Region "Methods"

    Private Function GetKey(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idGrupo As Integer, idTipoD As Integer, turno As Integer) As String
        ' Unlike the other GetKey methods, turno is an Integer here, and the array mixes numbers
        ' and text before joining.
        Return String.Join("#", {idProfessor, dia.ToSqlDate(), horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno})
    End Function

    ''' <summary>
    ''' Exact match only; a group 9 query does not find an absence stored under group 0.
    ''' </summary>
    Public Function TemFalta(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer, _
                                     idGrupo As Integer, idTipoD As Integer, turno As Integer) As Boolean

        Dim key = GetKey(idProfessor, dia, horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno)

        Return _hash.Contains(key)
    End Function

    ''' <summary>
    ''' Este flag e usado, para verificar só o grupo 0: aula assitida apenas vale falta para grupos positivos, negativos (faltas a todo grupo,
    ''' estes só vale para a disciplina. Caso insista a ver se falta em negativos, não estará a verificar correctamente
    ''' </summary>
    Public Function TemFalta(idProfessor As Integer, dia As DateTime, horaInicio As String, horaTermo As String, idTurma As Integer, idDisciplina As Integer,
                             idGrupo As Integer, idTipoD As Integer, turno As Integer, ignorarGruposNegativosNasFaltas As Boolean) As Boolean

        ' First tries the exact group, then, only when the flag is set and no exact match exists,
        ' retries with group 0. Example: a query for group 9 with the flag set finds absences
        ' loaded with group 0 or any negative group; without the flag it finds only group 9.
        Dim f = TemFalta(idProfessor, dia, horaInicio, horaTermo, idTurma, idDisciplina, idGrupo, idTipoD, turno)

        If Not f AndAlso ignorarGruposNegativosNasFaltas Then
            f = TemFalta(idProfessor, dia, horaInicio, horaTermo, idTurma, idDisciplina, 0, idTipoD, turno)
        End If

        Return f
    End Function

#End Region 'Methods

End Class

''' <summary>
''' Carries the record fields that callers of the lookup need.
''' </summary>
Public Class SumarioSimples
    Public Property Id As Integer
    Public Property IdProfessor As Integer
    Public Property SemNumeracao As Boolean
    Public Property Descricao As String

    ''' <summary>
    ''' Copies Id, the unnumbered flag, teacher and description from the row's aliased columns,
    ''' using the defaults passed to Try.
    ''' </summary>
    Public Sub New(r As DataRow)
        Me.Id = r.Try("Id", 0)
        Me.SemNumeracao = r.Try("SemNumeracao", False)
        Me.IdProfessor = r.Try("ProfessorId", 0)
        Me.Descricao = r.Try("Descricao")
    End Sub
End Class

End Namespace
