Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class ProfessorWebServise

    ''' <summary>
    ''' As DaListaAlunosParaFaltasSemSumario, for a lesson given also by its start and end times: a
    ''' student's absence of that day and lesson time is his when it was recorded for those times too
    ''' (TempoTipoFalta.HoraInicio/HoraTermo); blank times match by date and lesson time only.
    ''' </summary>
    Public Function DaListaAlunosParaFaltasSemSumario_V2(ByVal IDProfessor As Integer, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer,
                                                         ByVal IDTempoLectivo As Integer, ByVal Data As DateTime, ByVal HoraInicio As String, ByVal HoraTermo As String) As List(Of DTOFaltasAlunoParaSumario)
        ' Each student from the class list gets exactly one entry, with zeros when no absence
        ' matches.
        Dim Lista As New List(Of DTOFaltasAlunoParaSumario)
        ' The training component of the shift offer narrows which students of the class and
        ' subject are listed.
        Dim ID As Integer = New CursoService().DaIDComponenteFormacaoPelaOfertaTurno(IDOfertaTurno)
        ' Absences are matched on the period's Tempo number, not on the IDTempoLectivo key itself.
        Dim Tempo As Integer = New AnoLectivoTempoLectivo(IDTempoLectivo).Tempo
        ' Both times must be non-blank to match by hours. If either one is blank, matching falls
        ' back to date and period only.
        Dim PorHoras As Boolean = Not String.IsNullOrWhiteSpace(HoraInicio) AndAlso Not String.IsNullOrWhiteSpace(HoraTermo)

        For Each DTO As DTOAlunosDaDisciplinaDoProfessor In DaListaAlunosProfessorParaDirectorTurma(IDTurma, IDDisciplina, ID)
            Dim Tipos As New List(Of Integer)
            Dim IDLinhaMatriculaFalta As Integer = 0
            ' The hour condition is appended only when PorHoras is set. @inicio and @termo are
            ' passed in every case, with Nothing turned into "".
            Dim sql As String = "SELECT M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta, M_TempoTipoFalta.FK_TipoFalta FROM M_LinhaMatriculaFalta " &
                                "INNER JOIN M_TempoTipoFalta ON M_TempoTipoFalta.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta " &
                                "WHERE M_LinhaMatriculaFalta.FK_LinhaMatricula = @linha AND CAST(M_LinhaMatriculaFalta.DataFalta AS DATE) = @data AND M_TempoTipoFalta.Tempo = @tempo" &
                                If(PorHoras, " AND M_TempoTipoFalta.HoraInicio = @inicio AND M_TempoTipoFalta.HoraTermo = @termo", "")
            ' The CAST on DataFalta and Data.Date both drop the time of day, so any time on the
            ' same day matches.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql,
                                                    MilaLia.Core.SQL.Parameter("@linha", DTO.IDLinhaMatricula), MilaLia.Core.SQL.Parameter("@data", Data.Date),
                                                    MilaLia.Core.SQL.Parameter("@tempo", Tempo), MilaLia.Core.SQL.Parameter("@inicio", If(HoraInicio, "")),
                                                    MilaLia.Core.SQL.Parameter("@termo", If(HoraTermo, "")))
            ' Each row is one absence kind for the period. IDLinhaMatriculaFalta keeps the last
            ' row's key, or 0 when no row matches. Kinds {1, 3} give the flags 1, 0, 0, 1, 0,
            ' since they are tested in the order 1, 4, 2, 3, 5.
            For Each r As DataRow In dt.Rows
                IDLinhaMatriculaFalta = r.Try(Of Integer)("PK_LinhaMatriculaFalta", 0)
                Tipos.Add(r.Try(Of Integer)("FK_TipoFalta", 0))
            Next
            ' The kinds as D_TipoFalta numbers them (TipoFaltasEnum), as DaListaAlunosParaFaltasSemSumario splits them.
            Lista.Add(New DTOFaltasAlunoParaSumario(IDLinhaMatriculaFalta, DTO.IDLinhaMatricula, DTO.FK_Aluno, DTO.NomeAluno, DTO.Processo, DTO.NumOrdem,
                                                    If(Tipos.Contains(1), 1, 0), If(Tipos.Contains(4), 1, 0), If(Tipos.Contains(2), 1, 0),
                                                    If(Tipos.Contains(3), 1, 0), If(Tipos.Contains(5), 1, 0)))
        Next
        Return Lista
    End Function

End Class
End Namespace
