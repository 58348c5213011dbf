' Reads and saves student absences for summaries of non-teaching activities, and fetches
' per-student absence and presence details for one activity. Reading and saving go through
' FaltasSumariosNaoLetivas. Both GetFaltasSumario and SaveFaltasSumario rely on PodeGravarFaltas,
' which builds its limits from the regular app config and the punctuality setting.
' SaveFaltasAlunos writes the same records but with no summary and no permission check.
Namespace AppServices.GalmelioApp
    Public Class FaltasNaoLetivas
        Public Shared Function GetFaltasSumario(s As Models.SumarioModel, ip As String) As ValidationResult(Of List(Of Models.AlunoFaltas))
            Dim faltas As New List(Of Models.AlunoFaltas)
            ' Activity id 11 returns an empty valid list at once, before any permission check or
            ' data query.
            If s.FK_ActividadeNaoLectiva = 11 Then
                Return ValidationResult(Of List(Of Models.AlunoFaltas)).ValidResult(faltas)
            End If
            Dim podeMarcarFaltas As Boolean = PodeGravarFaltas(s, ip)
            ' Nothing is passed for the class, so the active year is resolved from modality and
            ' application only.
            Dim anoletivo As Integer = TalroZo.GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(Nothing, s.ModalidadeDeEnsino, s.Aplicacao).AnoLectivo
            Dim Faltasdto As List(Of DALDTOs.DTOAlunoFaltas) = TalroZo.Faltas.FaltasSumariosNaoLetivas.GetFaltas(s.Id, s.AlunosInscritos, anoletivo, s.FK_ActividadeNaoLectiva,
                                                                                                         s.DataSumario, s.HoraInicio, s.HoraTermo, s.FK_ProfessorActividadeNaoLectiva,
                                                                                                         s.FK_Turma)
            faltas = Models.AlunoFaltas.FromDTOAlunoFaltas(Faltasdto, Not podeMarcarFaltas, "")
            Return ValidationResult(Of List(Of Models.AlunoFaltas)).ValidResult(faltas)
        End Function

        Public Shared Function SaveFaltasSumario(s As Models.SumarioModel, faltas As List(Of Models.AlunoFaltas), user As String, ip As String) As ValidationResult
            ' An empty or null list succeeds without a permission check or a write.
            If faltas Is Nothing OrElse Not faltas.Any() Then Return ValidationResult.ValidResult()

            If Not PodeGravarFaltas(s, ip) Then Return ValidationResult.NotValidResult("Não é possível gravar as faltas.")

            Dim faltasdto As List(Of DALDTOs.DTOAlunoFaltas) = Models.AlunoFaltas.ToDTOAlunoFaltas(faltas)
            ' The data layer's result is returned unchanged, including any failure it reports.
            Return TalroZo.Faltas.FaltasSumariosNaoLetivas.SaveFaltasSumario(faltasdto, user, ip)
        End Function

        Private Shared Function PodeGravarFaltas(s As Models.SumarioModel, ip As String) As Boolean
            Dim appId = 1
            ' The config for this appId supplies the maximum days and minutes used in the check
            ' below.
            Dim config As GalmelioAppConfigsRegular = GalmelioAppHelper.GetConfigsRegular(appId)

            ' s.Id > 0 tells the check whether the summary already exists. As in the artistic
            ' path, only IsValid survives.
            Return TalroZo.Faltas.FaltasSumariosNaoLetivas.PodeMarcarFaltas(False, s.Aplicacao, s.ModalidadeDeEnsino, s.DataSumario, s.HoraInicio, s.FK_Professor, s.FK_ActividadeNaoLectiva, s.FK_ProfessorActividadeNaoLectiva, s.FK_Turma, s.FK_Disciplina, s.Id > 0, New ConfigGalmelioAlunosManager(MilaLia.Core.Shared.AppItem.App).PontualidadeSumarioPermitida(True), config.NumeroMaximoDiasParaFazerSumarioNaoLetivo, config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo).IsValid
        End Function

        ''' <summary>
        ''' Only a null or empty list short-circuits here. Otherwise the rows are converted and
        ''' saved with no permission check.
        ''' </summary>
        Public Shared Function SaveFaltasAlunos(faltas As List(Of Models.AlunoFaltas), user As String, ip As String) As ValidationResult
            If faltas Is Nothing OrElse Not faltas.Any() Then Return ValidationResult.ValidResult()

            Dim faltasdto As List(Of DALDTOs.DTOAlunoFaltas) = Models.AlunoFaltas.ToDTOAlunoFaltas(faltas)
            Return TalroZo.Faltas.FaltasSumariosNaoLetivas.SaveFaltasAlunos(faltasdto, user, ip)
        End Function

        Public Shared Function GetDetalhesFaltasPresencasAlunoActividade(dados As Models.TotaisDeFaltas.DadosParaDetalhes) As List(Of Models.FaltaAlunoDetalhe)
            Dim activNaoLectiva As New AtividadesNaoLetivas
            Dim detalhes As List(Of DALDTOs.DTOFaltasAluno) = activNaoLectiva.GetDetalhesFaltasPresencasAlunoActividade(dados.IdAluno, dados.IdAtividadeNaoLetivaProf)
            ' Each detail DTO is mapped one to one, keeping the order the service returned.
            Return detalhes.Select(Function(f) Models.FaltaAlunoDetalhe.FromDTO(f)).ToList()
        End Function
    End Class
End Namespace
