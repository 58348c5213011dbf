' Reads and saves student absence records for a lesson summary of a discipline group, where the
' rows depend on the summary's date, time slot, teacher and enrolled students. Reading and saving
' both call PodeGravarFaltas, which asks ArtisticoFaltasService about the summary's slot in the
' active school year and keeps only the IsValid flag. Saving runs in a fixed order: first the
' basic field checks, then the permission check, then two writes from the same DTO list, absences
' first and presences second.
Namespace AppServices.GalmelioApp
    Public Class FaltasArtistico

        Public Shared Function GetFaltas(sumario As Models.SumarioModel, ip As String) As ValidationResult(Of List(Of Models.AlunoFaltas))
            Dim faltas As New List(Of Models.AlunoFaltas)
            Dim anoletivo As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites = GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(sumario.FK_Turma, sumario.ModalidadeDeEnsino, sumario.Aplicacao)
            Dim podeMarcarFaltas As Boolean = PodeGravarFaltas(sumario, ip)
            Dim idsSumarios As New List(Of Integer)

            ' Only a stored summary (Id > 0) has related summary ids. A new summary sends an empty
            ' list, and the Id = 0 argument below tells the service that the summary is new.
            If sumario.Id > 0 Then
                idsSumarios = CursoArtisticoHelper.DaIdsSumarios(sumario.Id)
            End If
            Dim faltasDTO As List(Of DALDTOs.DTOAlunoFaltas) = EnsinoArtistico.ArtisticoFaltasService.GetAlunosGrupoDisciplinaComFaltas(anoletivo.AnoLectivo, sumario.FK_Disciplina, sumario.DataSumario,
                                                                                                                                        sumario.HoraInicio, sumario.HoraTermo, sumario.IdAlunosDisciplinaProfessor, sumario.FK_Professor,
                                                                                                                                        idsSumarios, sumario.AlunosInscritos, sumario.Id = 0, True)
            ' The inverse of the permission result is passed here, so a False from
            ' PodeGravarFaltas reaches the conversion as True.
            faltas = Models.AlunoFaltas.FromDTOAlunoFaltas(faltasDTO, Not podeMarcarFaltas, "")

            ' The result is always valid, even when the service returns no rows. Lack of
            ' permission only changes the flag passed above.
            Return ValidationResult(Of List(Of Models.AlunoFaltas)).ValidResult(faltas)
        End Function

        Public Shared Function SaveFaltasSumario(s As Models.SumarioModel, faltas As List(Of Models.AlunoFaltas), user As String, ip As String) As ValidationResult
            ' Malformed rows are rejected before the permission query runs. A null or empty list
            ' passes this step, and the save then goes on to the permission check and an empty
            ' write.
            Dim validaDados As ValidationResult = ValidaDadosFaltas(faltas)
            If Not validaDados.IsValid Then Return validaDados

            If Not PodeGravarFaltas(s, ip) Then Return ValidationResult.NotValidResult("Não é possível gravar as faltas.")

            Return SaveFaltasSemValidacoes(faltas, user, ip)
        End Function


        Private Shared Function SaveFaltasSemValidacoes(faltas As List(Of Models.AlunoFaltas), user As String, ip As String) As ValidationResult
            Dim faltasDTO As List(Of DALDTOs.DTOAlunoFaltas) = Models.AlunoFaltas.ToDTOAlunoFaltas(faltas)
            Dim serv As New EnsinoBasico.FaltasServiceNovoLayout
            ' Absences are written first through the general service with a True flag. Presences
            ' are then written from the same DTO list.
            serv.GravaFaltaAluno(faltasDTO, user, ip, True)

            EnsinoArtistico.ArtisticoFaltasService.GravaPresencasAluno(faltasDTO, user, ip)

            ' The reply is valid whatever the two writes did, because neither return value is
            ' looked at.
            Return New ValidationResult(True, "")
        End Function

        Private Shared Function ValidaDadosFaltas(faltas As List(Of Models.AlunoFaltas)) As ValidationResult
            ' A null or empty list counts as valid, so there is nothing to check.
            If faltas Is Nothing OrElse Not faltas.Any() Then Return ValidationResult.ValidResult()

            'verificar dados basicos
            If faltas.Any(Function(x) x.IdAluno = 0 OrElse
                                x.IdDisciplina = 0 OrElse
                                x.IdLinhaMatricula = 0 OrElse
                                x.IdMatricula = 0 OrElse
                                x.Data = Nothing OrElse
                                String.IsNullOrWhiteSpace(x.HoraInicio) OrElse
                                String.IsNullOrWhiteSpace(x.HoraTermo)) Then Return ValidationResult.NotValidResult("Dados de faltas a gravar incorrectos!")

            Return ValidationResult.ValidResult()
        End Function


        Private Shared Function PodeGravarFaltas(s As Models.SumarioModel, ip As String) As Boolean
            Dim appId As Integer = 1

            ' The school year comes from GetDatasLimitesDoAnoLectivoAtivo for the class alone.
            ' GetFaltas gets its year differently, from the global service using the class,
            ' modality and application. The service's message is dropped and only IsValid is
            ' returned.
            Return EnsinoArtistico.ArtisticoFaltasService.PodeMarcarFaltas(False, s.DataSumario, s.HoraInicio, s.HoraTermo, s.FK_Professor, s.FK_Turma, s.FK_Disciplina, New EnsinoBasico.AnoLectivoService().GetDatasLimitesDoAnoLectivoAtivo(s.FK_Turma).AnoLectivo, s.FK_TipoDisciplina, s.NumeroTurno, ip, appId).IsValid
        End Function

    End Class
End Namespace
