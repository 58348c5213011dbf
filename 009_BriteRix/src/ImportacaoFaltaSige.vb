' Fetches, from the SIGE SOAP service, the students who were absent from a teacher's lesson and
' maps them to local student process numbers. A summary id enters through
' GetAusenciasSigeProfissional, which asks DataTermo to turn that summary into a start and end
' time. GetAusenciasSige then requests that teacher's attendance records for the window and class,
' and looks the returned student IDs up in IdentAluno. Every call goes through one service client
' whose endpoint comes from the constructor's URL. A private helper finds or creates a subject in
' SIGE under a "Galmelio_" external ID.
Imports BriteRix.Sige3ws36
Imports System.ServiceModel
Imports BriteRix.DALIDENT
Imports BriteRix.DAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Public Class ImportacaoFaltaSige

    ''' <summary>
    ''' One SOAP client, reused by every call on this instance; its address is set once, in the
    ''' constructor.
    ''' </summary>
    Private ws As SIGE3WebServiceSoapClient

    Public Sub New(url As String)
        ws = New SIGE3WebServiceSoapClient()
        ' The client is built from its default configuration and only the endpoint address is
        ' replaced, so binding settings still come from configuration.
        ws.Endpoint.Address = New EndpointAddress(url)
    End Sub

    ''' <summary>
    ''' The query filters by teacher tax number, time window and class. Any failure is logged and
    ''' rethrown wrapped, including the no-equivalent-teacher exception below, so callers always see
    ''' "Erro sincronização SIGE." with the cause as InnerException.
    ''' </summary>
    Public Function GetAusenciasSige(idProfessor As Integer, idDisciplina As Integer, datahoraInicio As Date, idTurma As Integer, datahoraFim As Date) As List(Of Integer)
        Try
            'busca professor equivalente no SIGE
            Dim prof = New DALIDENT.Professor(idProfessor)
            ' The teacher is matched in SIGE with NumeroContribuinte as the external ID; the
            ' result is only tested for Nothing.
            Dim userProf = ws.GetUtilizadorByExternalID(prof.NumeroContribuinte)

            If userProf Is Nothing Then Throw New Exception("Não foi encontrada equivalência, para o(a) docente do sumário, no programa SIGE.")

            'busca ausências no SIGE
            Dim ausencias = ws.GetAssiduidadeSalasFiltroTurma(prof.NumeroContribuinte, datahoraInicio, datahoraFim, "Prof_" & idTurma)

            'obtem alunos correspondentes aos registos no Galmelio
            Dim users = ausencias.Select(Function(x) x.UtilizadorExternalID).Distinct.ToList

            ' Returning early means the IN query below is never built with an empty value list; no
            ' absences gives an empty list.
            If users.Count = 0 Then Return New List(Of Integer)()

            ' SIGE external IDs are compared against IdentAluno primary keys; IDs with no local
            ' row simply drop out of the result.
            Dim res = New IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, users).Load()

            'retorna lista de numero de processo dos alunos ausentes
            Return res.Select(Function(x) x.NumeroProcesso).Distinct.ToList
        Catch ex As Exception
            ' The log row keeps only the message text; the full exception survives as the
            ' InnerException of the one thrown below.
            Dim log = New Log()
            log.Descricao = ex.Message
            log.Tipo = "Erro sincronização SIGE"
            log.Save("FaltasSige")
            Throw New Exception("Erro sincronização SIGE.", ex)
        End Try
    End Function


    ''' <summary>
    ''' Looks the subject up by "Galmelio_" and its id, then by exact full name among all subjects,
    ''' and otherwise creates it. SalvarDisciplina gets True for a new subject and False for an
    ''' existing one.
    ''' </summary>
    Private Function GetExternalIDDisciplinaSige(idDisciplina As Integer) As String
        Dim disciplina = ws.GetDisciplinaByExternalID("Galmelio_" & idDisciplina)

        If disciplina IsNot Nothing Then
            Return disciplina.ExternalID
        End If

        Dim disciplinaGalmelio = New DAL.Disciplina(idDisciplina)
        Dim disciplinas = ws.GetAllDisciplina().ToList()
        ' Exact string match of Nome against NomeExtenso; List.Find returns the first subject if
        ' several share the name.
        Dim wdisciplina = disciplinas.Find(Function(x) x.Nome = disciplinaGalmelio.NomeExtenso)

        If wdisciplina Is Nothing Then
            wdisciplina = New WSDisciplina()
            wdisciplina.ExternalID = "Galmelio_" & idDisciplina
            wdisciplina.Nome = disciplinaGalmelio.NomeExtenso
            wdisciplina.Sigla = disciplinaGalmelio.NomeReduzido

            Dim res = ws.SalvarDisciplina(wdisciplina, True)

            ' On a failed save, the service's message is returned in place of an external ID, so
            ' the caller gets a string either way.
            If res.Ok = False Then
                Return res.Message
            Else
                Return wdisciplina.ExternalID
            End If
        Else
            ' Stamping the matched subject with the "Galmelio_" ID lets the first lookup find it
            ' directly next time.
            wdisciplina.ExternalID = "Galmelio_" & idDisciplina

            Dim res = ws.SalvarDisciplina(wdisciplina, False)

            If res.Ok = False Then
                Return res.Message
            Else
                Return wdisciplina.ExternalID
            End If
        End If
    End Function

    Public Function GetAusenciasSigeProfissional(idSumario As Integer) As List(Of Integer)
        ' The summary row supplies teacher, subject, class and date; DataTermo derives the time
        ' window from it.
        Dim _SumarioProfessor = New ProfessorSumario(idSumario)
        Dim termos = DataTermo(_SumarioProfessor)

        ' Argument order matters: the start time comes before the class id, and the end time comes
        ' last.
        Return GetAusenciasSige(_SumarioProfessor.Fk_Professor, _SumarioProfessor.Fk_Disciplina, termos.Item1, _SumarioProfessor.Fk_Turma, termos.Item2)
    End Function

    Public Function DataTermo(s As ProfessorSumario) As Tuple(Of Date, Date)
        ' Finds the curricular offer that joins this summary's class to its module distribution;
        ' FirstCell reads column 0 of the first row.
        Dim idOfertaCurricular = DB.Select(DAL.OfertaCurricular.Columns.Pk_OfertaCurricular). _
                        From(DAL.OfertaCurricular.Schema). _
                        InnerJoin(DAL.DistribuicaoModulo.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn). _
                        Where(DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(s.Fk_Turma). _
                        And(DAL.DistribuicaoModulo.Columns.Pk_DistribuicaoModulo).IsEqualTo(s.Fk_DistribuicaoModulo). _
                        ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)

        Dim turma = New DAL.Turma(s.Fk_Turma)
        ' The school year is loaded by matching its Ano column to the class's AnoLectivo value,
        ' not by primary key.
        Dim anoLectivo = New DAL.AnoLectivo(DAL.AnoLectivo.Columns.Ano, turma.AnoLectivo)

        ' The date is written as year plus zero-padded month and day, so month 3 and day 7 become
        ' "03" and "07". Rows are ordered by TempoLectivo so the first row is the earliest period
        ' and the last row the latest.
        Dim sql = DB.Select.From(DAL.HorarioData.Schema).BuildSqlStatement & " Where " & _
                  DAL.HorarioData.Columns.Fk_Turma & " = " & s.Fk_Turma & " And " & DAL.HorarioData.Columns.Fk_OfertaTurno & " = " & s.Fk_OfertaTurno & _
                  " And " & DAL.HorarioData.Columns.Fk_OfertaCurricular & " = " & idOfertaCurricular & " And " & DAL.HorarioData.Columns.Data & " = '" & s.DataSumario.Year & s.DataSumario.Month.ToString().PadLeft(2, "0"c) & s.DataSumario.Day.ToString().PadLeft(2, "0"c) & "'" & _
                  " Order by TempoLectivo "

        Dim rsHorario = MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        Dim tInicio = s.HoraInicio
        Dim tFim = s.HoraFim

        ' Times are "HH:mm" strings split on ':' (Chr(58)); "14:05" gives "14" and "05", which
        ' become 14 and 5 when passed to the Date constructor.
        Dim hoursTermo = tFim.Split(Chr(58))(0)
        Dim minutesTermo = tFim.Split(Chr(58))(1)
        Dim hoursInicio = tInicio.Split(Chr(58))(0)
        Dim minutesInicio = tInicio.Split(Chr(58))(1)

        ' With zero or one timetable row, the summary's own start and end times are used
        ' unchanged.
        If rsHorario.Rows.Count < 2 Then
            Return Tuple.Create(New Date(s.DataSumario.Year, s.DataSumario.Month, s.DataSumario.Day, hoursInicio, minutesInicio, 0), New Date(s.DataSumario.Year, s.DataSumario.Month, s.DataSumario.Day, hoursTermo, minutesTermo, 0))
        Else

            ' Period timetable of the school year, giving each period number its start and end
            ' time.
            Dim anosLectivosHorario = New AnoLectivoTempoLectivoCollection().Where(AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo, anoLectivo.Pk_AnoLectivo).Load().GetList()

            Dim tempoInicio = CInt(rsHorario.Rows(0)(HorarioData.Columns.TempoLectivo))
            Dim tempoFim = CInt(rsHorario.Rows(rsHorario.Rows.Count - 1)(HorarioData.Columns.TempoLectivo))

            ' For rows with periods 2 to 4, the window runs from the start of period 2 to the end
            ' of period 4. A period with no timetable entry makes Find return Nothing, and the
            ' split below then throws.
            Dim timeInicio = anosLectivosHorario.Find(Function(x) x.Tempo = tempoInicio)
            Dim timeTermo = anosLectivosHorario.Find(Function(x) x.Tempo = tempoFim)

            hoursTermo = timeTermo.HoraTermo.Split(Chr(58))(0)
            minutesTermo = timeTermo.HoraTermo.Split(Chr(58))(1)
            hoursInicio = timeInicio.HoraInicio.Split(Chr(58))(0)
            minutesInicio = timeInicio.HoraInicio.Split(Chr(58))(1)

            ' Seconds are always zero; only the date of the summary and the period times are used.
            Dim dateInicio = New Date(s.DataSumario.Year, s.DataSumario.Month, s.DataSumario.Day, hoursInicio, minutesInicio, 0)
            Dim dateTermo = New Date(s.DataSumario.Year, s.DataSumario.Month, s.DataSumario.Day, hoursTermo, minutesTermo, 0)

            Return Tuple.Create(dateInicio, dateTermo)
        End If
    End Function
End Class
