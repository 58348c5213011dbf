Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Profissional
    ''' <summary>
    ''' The absences the vocational summaries mark, and the alert of the students who reach the absence limit of the
    ''' summary's subject (the point at which the recovery measures are mobilised).
    ''' </summary>
    Public Class ProfissionalFaltasService

        ''' <summary>
        ''' Writes the absence kinds of each student for the summary's day and lesson time (as ProfessorWebServise does)
        ''' and, with ConfigNotificacoesLimiteFaltas, gives the names (", " between) of the students of the list whose
        ''' absences in the subject (injustificada, disciplinar, justificada: codes 1, 3, 4, as DaDiaAtingiuLimiteFaltas
        ''' counts them) reached the subject's limit for the class (GetMaximoFaltasMXTurma; the whole course's load with
        ''' ConfigTotalFaltasPorAnoLectivo); "" when none or without the setting.
        ''' </summary>
        Public Function GravaMarcacaoFaltasAlunosParaAlertaDeMobilizacao(lista As List(Of BriteRix.DALDTOs.DTOFaltasAlunoParaSumario), idSumario As Integer, IDEscola As Integer, IDProfessor As Integer,
                                                                         ConfigNotificacoesLimiteFaltas As Boolean, ConfigTotalFaltasPorAnoLectivo As Boolean, ConfigTipoMXPortaria235 As Integer,
                                                                         SumariosPorHoraInicioFim As Boolean, AnoCurricular123 As Boolean, user As String, tipoPrograma As String,
                                                                         UtilizadorLOG As String, EnderecoIP As String) As String
            ' IDEscola, IDProfessor, ConfigTipoMXPortaria235, SumariosPorHoraInicioFim, AnoCurricular123 and EnderecoIP are taken and unused: the summary gives the class and subject, and no file shows what they change.
            If lista Is Nothing OrElse lista.Count = 0 Then Return ""
            Call New BriteRix.DAL.ProfessorWebServise().GravaMarcacaoFaltasAlunos(lista, idSumario, user, tipoPrograma, UtilizadorLOG)

            If Not ConfigNotificacoesLimiteFaltas Then Return ""
            Dim sumario As New BriteRix.DAL.ProfessorSumario(idSumario)
            If sumario.IsNew Then Return ""
            Dim turma As New BriteRix.DAL.Turma(sumario.Fk_Turma)
            Dim limite = New BriteRix.DAL.CursoService().GetMaximoFaltasMXTurma(sumario.Fk_Turma, turma.AnoLectivo, ConfigTotalFaltasPorAnoLectivo) _
                                                            .FirstOrDefault(Function(l) l.PK_Disciplina = sumario.Fk_Disciplina)
            If limite Is Nothing OrElse limite.Maximo_Faltas <= 0 Then Return ""

            Dim nomes As New List(Of String)
            For Each dto In lista
                If dto.FK_LinhaMatricula = 0 Then Continue For
                Dim total As Integer = MilaLia.Core.SQL.S(Of Integer)(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                    "SELECT COUNT(*) FROM M_TempoTipoFalta INNER JOIN M_LinhaMatriculaFalta ON M_TempoTipoFalta.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta " &
                    "WHERE M_LinhaMatriculaFalta.FK_LinhaMatricula = @Linha AND M_TempoTipoFalta.FK_TipoFalta IN (1, 3, 4)",
                    MilaLia.Core.SQL.Parameter("@Linha", dto.FK_LinhaMatricula))
                If total >= limite.Maximo_Faltas AndAlso Not nomes.Contains(dto.Nome_Aluno) Then nomes.Add(dto.Nome_Aluno)
            Next
            Return String.Join(", ", nomes)
        End Function

    End Class
End Namespace
