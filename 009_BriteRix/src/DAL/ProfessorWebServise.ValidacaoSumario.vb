Imports MilaLia.Core.Extensions.Data

Namespace DAL
    Partial Public Class ProfessorWebServise

        ''' <summary>
        ''' True when the teacher's assignment to the shift offer (M_ProfessorTurno) covers the date:
        ''' started on or before it and not finished before it (no end: still running). With
        ''' soActivos only the active assignments count.
        ''' </summary>
        Public Function VerificaSeDocentePodeTerActividadeLectivaA(ByVal Data As Date, ByVal IDProfessor As Integer, ByVal IDOfertaTurno As Integer, ByVal soActivos As Boolean) As Boolean
            Dim q = DB.Select(ProfessorTurno.Columns.Inicio, ProfessorTurno.Columns.Fim, ProfessorTurno.Columns.Activo).From(ProfessorTurno.Schema) _
                .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                .And(ProfessorTurno.Columns.Fk_OfertaTurno).IsEqualTo(IDOfertaTurno)
            For Each dr As DataRow In q.ExecuteDataSet().Tables(0).Rows
                If soActivos AndAlso Not dr.Try(Of Boolean)(ProfessorTurno.Columns.Activo, False) Then Continue For
                Dim inicio As Date = dr.Try(Of Date)(ProfessorTurno.Columns.Inicio, Date.MinValue)
                Dim fim As Date = dr.Try(Of Date)(ProfessorTurno.Columns.Fim, Date.MaxValue)
                If Data.Date >= inicio.Date AndAlso Data.Date <= fim.Date Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' True when no summary exists for this class, subject, shift offer, module and day with
        ''' the same start and end times (the summaries counted by start and end time carry no
        ''' lesson period).
        ''' </summary>
        Public Function VerificaPodeGravarSumario(ByVal Dia As DateTime, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, ByVal IDDistribuicaoModulo As Integer, ByVal HoraInicio As String, ByVal HoraFim As String) As Boolean
            Dim qc As New SubSonic.QueryCommand(DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).BuildSqlStatement() &
                " WHERE " & ProfessorSumario.Columns.Fk_Turma & " = @Turma AND " & ProfessorSumario.Columns.Fk_Disciplina & " = @Disciplina AND " &
                ProfessorSumario.Columns.Fk_OfertaTurno & " = @OfertaTurno AND " & ProfessorSumario.Columns.Fk_DistribuicaoModulo & " = @Modulo AND " &
                "CONVERT(date, " & ProfessorSumario.Columns.DataSumario & ") = @Dia AND " & ProfessorSumario.Columns.HoraInicio & " = @HoraInicio AND " & ProfessorSumario.Columns.HoraFim & " = @HoraFim",
                "SubSonicProvider")
            qc.AddParameter("@Turma", IDTurma, DbType.Int32)
            qc.AddParameter("@Disciplina", IDDisciplina, DbType.Int32)
            qc.AddParameter("@OfertaTurno", IDOfertaTurno, DbType.Int32)
            qc.AddParameter("@Modulo", IDDistribuicaoModulo, DbType.Int32)
            qc.AddParameter("@Dia", Dia.Date, DbType.Date)
            qc.AddParameter("@HoraInicio", HoraInicio, DbType.String)
            qc.AddParameter("@HoraFim", HoraFim, DbType.String)
            Return SubSonic.DataService.GetDataSet(qc).Tables(0).Rows.Count = 0
        End Function

        ''' <summary>
        ''' The name of a subject that already has a summary in the class on that day at hours that
        ''' overlap HoraInicio..HoraTermo, or "" when there is none; the same rules as
        ''' VerificaJaExisteSumarioTurma_Disciplina_Dia_Tempo, with the hours in place of the lesson
        ''' period.
        ''' </summary>
        Public Function VerificaJaExisteSumarioTurma_Disciplina_Dia_HoraInicioHoraTermo(ByVal Dia As Date, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, ByVal HoraInicio As String, ByVal HoraTermo As String) As String
            Dim DisciplinaS As String = ""
            Dim ServicoTurma As New TurmaWebService
            Dim DaTurmaComTurnos As Boolean = IDOfertaTurno <> 0 AndAlso ServicoCurso.VerificaDisciplinaTemTurno(IDOfertaTurno)

            Dim qc As New SubSonic.QueryCommand(DB.Select(ProfessorSumario.Columns.Fk_Disciplina, ProfessorSumario.Columns.Fk_OfertaTurno).From(ProfessorSumario.Schema).BuildSqlStatement() &
                " WHERE " & ProfessorSumario.Columns.Fk_Turma & " = @Turma AND CONVERT(date, " & ProfessorSumario.Columns.DataSumario & ") = @Dia AND " &
                ProfessorSumario.Columns.HoraInicio & " < @HoraTermo AND " & ProfessorSumario.Columns.HoraFim & " > @HoraInicio",
                "SubSonicProvider")
            qc.AddParameter("@Turma", IDTurma, DbType.Int32)
            qc.AddParameter("@Dia", Dia.Date, DbType.Date)
            qc.AddParameter("@HoraInicio", HoraInicio, DbType.String)
            qc.AddParameter("@HoraTermo", HoraTermo, DbType.String)

            For Each dr As DataRow In SubSonic.DataService.GetDataSet(qc).Tables(0).Rows
                Dim idOfTur As Integer = dr.Try("FK_OfertaTurno", 0)
                If dr.Try("FK_Disciplina", 0) = IDDisciplina Then
                    If idOfTur = IDOfertaTurno Then DisciplinaS = New Disciplina(IDDisciplina).NomeExtenso
                Else
                    If DaTurmaComTurnos AndAlso idOfTur <> 0 AndAlso ServicoCurso.VerificaDisciplinaTemTurno(idOfTur) Then
                        If ServicoTurma.CheckOfertasTurnosDoMesmoGrupoAlunos(IDOfertaTurno, idOfTur) = False Then Continue For
                    End If
                    DisciplinaS = New Disciplina(dr.Try("FK_Disciplina", 0)).NomeExtenso
                End If
            Next
            Return DisciplinaS
        End Function

    End Class

    Partial Public Class CursoService
        ''' <summary>The option group of the subject a shift offer teaches (0 when none).</summary>
        Public Function DaIDGrupoOpcaoDisciplinarPelaOfertaTurno(ByVal IDOfertaTurno As Integer) As Integer
            Dim m As New MatrizCurricular(DaIDMatrizCurricularPelaOfertaTurno(IDOfertaTurno))
            Return If(m.IsNew, 0, m.Fk_GrupoOpcaoDisciplinar)
        End Function
    End Class

    Partial Public Class AnoLectivoService
        ''' <summary>
        ''' The lesson period Tempo of the class's school year: the school's periods, as the
        ''' vocational store (AnoLectivoTempoLectivo) keeps them per school, not per class.
        ''' </summary>
        Public Function DaPKTempoLectivo(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Tempo As Integer, ByVal IDTurma As Integer) As Integer
            Return DaPKTempoLectivo(IDEscola, AnoLectivo, Tempo)
        End Function
    End Class
End Namespace
