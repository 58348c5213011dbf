' Builds, permission-checks and saves absence marks (faltas) for lessons in the professional
' teaching mode. It adapts between the shared DTOAlunoFaltas shape and the professional-specific
' DTOs and services. GetFaltasBySumario loads the students of one lesson summary with their
' current marks, and SaveFaltasBySumario sends edited marks back. The PodeMarcarFaltas overloads
' funnel into one final check that decides whether the current user may mark absences for that
' summary. GetFaltas and UpdateFaltas read and edit absences over a date range, for a whole class
' or for one enrolment.
Imports MilaLia.Avaliacoes
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Collections

Namespace Faltas
Public Class FaltasSumariosProfissional

    Public Shared Function SaveFaltasBySumario(faltas As List(Of DALDTOs.DTOAlunoFaltas), user As String, tipoPrograma As String, Config_profissional_LogUtilizadorIP As String, IDEscola As Integer, IDProfessor As Integer,
                                               ConfigNotificacoesLimiteFaltas As Boolean, ConfigTotalFaltasPorAnoLectivo As Boolean,
                                               ConfigTipoMXPortaria235 As Integer, SumariosPorHoraInicioFim As Boolean,
                                               AnoCurricular123 As Boolean, EnderecoIP As String) As Boolean

        ' A null or empty list counts as success and never reaches the service.
        If faltas Is Nothing OrElse Not faltas.Any Then Return True

        Dim lstFaltasProf = ConvertFaltasToProfissional(faltas)
        ' Every entry is treated as belonging to the summary of the first entry, so callers must
        ' pass marks for a single summary only.
        Dim idSumario = faltas.First.FK_Sumario

        Dim sv = New TalroZo.GLOBAL_.Profissional.ProfissionalFaltasService
        Dim nome = sv.GravaMarcacaoFaltasAlunosParaAlertaDeMobilizacao(lstFaltasProf, idSumario, IDEscola, IDProfessor, ConfigNotificacoesLimiteFaltas, ConfigTotalFaltasPorAnoLectivo, ConfigTipoMXPortaria235, SumariosPorHoraInicioFim, AnoCurricular123, user, tipoPrograma, Config_profissional_LogUtilizadorIP, EnderecoIP)

        Return True
    End Function

    Private Shared Function ConvertFaltasToProfissional(source As List(Of DALDTOs.DTOAlunoFaltas)) As List(Of BriteRix.DALDTOs.DTOFaltasAlunoParaSumario)
        Dim res As New List(Of BriteRix.DALDTOs.DTOFaltasAlunoParaSumario)
        For Each f In source
            ' Students with no mark entries at all are left out. A student whose entries are all
            ' flagged ParaApagar is still sent, with every flag at 0, so the service sees those
            ' marks as cleared.
            If f.Faltas Is Nothing OrElse Not f.Faltas.Any Then Continue For

            ' The five type flags start at 0 here and are set from the mark entries below.
            Dim nf = New BriteRix.DALDTOs.DTOFaltasAlunoParaSumario(f.IdFalta, f.FK_LinhaMatricula, f.FK_Aluno, f.Nome, f.Processo, f.Ordem, 0, 0, 0, 0, 0, False)

            ' Each flag is 1 if any entry of that type is not flagged for deletion. For example,
            ' entries {type 1 ParaApagar, type 5 kept} give Injustificada 0 and Pontualidade 1.
            nf.Falta_Injustificada = If(f.Faltas.Any(Function(x) x.FK_TipoFalta = 1 AndAlso Not x.ParaApagar), 1, 0)
            nf.Falta_Material = If(f.Faltas.Any(Function(x) x.FK_TipoFalta = 2 AndAlso Not x.ParaApagar), 1, 0)
            nf.Falta_Disciplinar = If(f.Faltas.Any(Function(x) x.FK_TipoFalta = 3 AndAlso Not x.ParaApagar), 1, 0)
            nf.Falta_Justificada = If(f.Faltas.Any(Function(x) x.FK_TipoFalta = 4 AndAlso Not x.ParaApagar), 1, 0)
            nf.Falta_Pontualidade = If(f.Faltas.Any(Function(x) x.FK_TipoFalta = 5 AndAlso Not x.ParaApagar), 1, 0)

            res.Add(nf)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Obtém a lista de marcações de faltas dos alunos de uma determinada turma-disciplina numa determinada data e tempo letivo
    ''' </summary>
    ''' <param name="idSumario"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFaltasBySumario(idSumario As Integer, idOfertaTurno As Integer, idProfessor As Integer, idTurma As Integer, idDiscip As Integer, idModulo As Integer, idTempo As Integer, dataSumario As Date, horaInicio As String, horaTermo As String,
                                       aulasConjuntas As String, ofertasTurnos As List(Of Tuple(Of Integer, Integer)), NumPautaTurmaProcesso As Boolean) As List(Of DTOAlunoFaltas)
        '20/04/22 - verificação se possui aulas conjugadas

        Dim lstOut As New List(Of DTOAlunoFaltas)

        ' Any non-empty aulasConjuntas string turns on the joint-lesson handling in both service
        ' calls. Its content is not read here.
        Dim verificaAulasConjugadas = Not String.IsNullOrEmpty(aulasConjuntas)
        Dim lst = TalroZo.Profissional.MarcacaoFaltasAlunosService.GetAlunos(idSumario, idProfessor, idTurma, idDiscip, idOfertaTurno, idTempo, dataSumario, horaInicio, horaTermo, verificaAulasConjugadas, ofertasTurnos)

        ' Holds the enrolments to exclude for this summary's single module. It is also reused
        ' below when working out each student's enrolment situation.
        Dim ignorarAlunoIds = TalroZo.Profissional.MarcacaoFaltasAlunosService.GetListasModulo(idSumario, verificaAulasConjugadas, New List(Of Integer) From {idModulo}, dataSumario)
        ' Enrolment details for all listed students are fetched in one batch rather than once per
        ' student.
        Dim infoMatriculas = TalroZo.Profissional.MatriculaService.GetDadosMatriculaByIdLinhaMatricula(lst.Select(Function(x) x.FK_LinhaMatricula).ToList)

        For Each a In lst
            If TalroZo.Profissional.MarcacaoFaltasAlunosService.ExcluiDaLista(a.FK_LinhaMatricula, ignorarAlunoIds) Then Continue For

            ' May be Nothing if the batch has no matching enrolment line. It is passed on to
            ' GetSituacaoAluno as it is.
            Dim linhaMatricula = infoMatriculas.FirstOrDefault(Function(x) x.IdLinhaMatricula = a.FK_LinhaMatricula)
            Dim situacaoa = TalroZo.Profissional.MarcacaoFaltasAlunosService.GetSituacaoAluno(linhaMatricula, a.FK_Aluno, dataSumario, ignorarAlunoIds)
            ' The constructor gets placeholders, and the key fields are then set explicitly
            ' through the properties below.
            Dim b = New DTOAlunoFaltas(a.FK_Aluno, a.Numero_Processo, a.Nome_Aluno, a.PK_LinhaMatriculaFalta, 0, "", Nothing, 0, "", a.Numero_Ordem, 0, a.FK_LinhaMatricula, dataSumario, "", "", 0, 0, "", "")
            b.FK_Aluno = a.FK_Aluno
            b.Processo = a.Numero_Processo
            b.Nome = a.Nome_Aluno
            b.IdFalta = a.PK_LinhaMatriculaFalta
            b.Ordem = a.Numero_Ordem
            b.FK_LinhaMatricula = a.FK_LinhaMatricula
            b.Data = dataSumario
            b.Modalidade = ModalidadeDeEnsino.Profissional
            b.FK_Sumario = idSumario
            b.IsEnabled = situacaoa.IsEnabled
            b.DisabledMessage = situacaoa.DisabledMessage
            b.FK_SituacaoMatricula = situacaoa.IdSituacaoMatricula
            ' The numeric 0/1 flags from the service become booleans, and these are turned back
            ' into a list of typed mark entries.
            b.Faltas = FaltasHelper.GetDTOFalta(a.Falta_Injustificada = 1, a.Falta_Justificada = 1, a.Falta_Disciplinar = 1, a.Falta_Pontualidade = 1, a.Falta_Material = 1, False, a.PK_LinhaMatriculaFalta)

            lstOut.Add(b)
        Next


        ' SITUAÇÕES DE MATRÍCULA
        Dim lstNomesSitMatric As New Dictionary(Of Integer, String)
        ' Situation abbreviations are resolved in one call for the distinct situation ids of the
        ' output rows.
        Dim lstSituacoesMatriculaPC = Global_.MatriculaService.DaDadosSituacaoMatricula(AppItem.PROFISSIONAL, lstOut.Select(Function(x) x.FK_SituacaoMatricula).Distinct.ToList)
        ' ToDictionary throws if the service returns the same situation id twice.
        lstNomesSitMatric = lstSituacoesMatriculaPC.ToDictionary(Function(x) x.PK_SituacaoMatricula, Function(x) x.Abreviatura)
        For Each f In lstOut
            ' Rows whose situation id is not found keep their default abbreviation.
            If lstNomesSitMatric.ContainsKey(f.FK_SituacaoMatricula) Then
                f.AbreviaturaSituacaoMatricula = lstNomesSitMatric(f.FK_SituacaoMatricula)
            End If
        Next

        Return lstOut
    End Function

    ''' <summary>
    ''' Obsolete with error set to True, so any call to this overload fails to compile. It drops
    ''' IdTempoLetivo, the two limit settings and EscolaUsaGamaIPS, then forwards the rest.
    ''' </summary>
    <Obsolete("Usar o outro PodeMarcarFaltas", True)>
    Public Shared Function PodeMarcarFaltas(idSumario As Integer, idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer, dataSumario As Date, IdTempoLetivo As Integer,
                                     isAdmin As Boolean, isProfessor As Boolean, isDT As Boolean, idEscola As Integer, anoLetivo As Integer,
                                     ConfigDTPodeMarcarFaltas As Boolean,
                                     ConfigLimiteMaximoDiasSumarios As Integer, ConfigLimiteMaximoMinutosSumarios As Integer,
                                     ConfigSumariosDCPodeMexer As Boolean, EscolaUsaGamaIPS As Boolean, horaInicio As String, horaTermo As String,
                                     idTipoDiscip As Integer, numeroTurno As Integer, ip As String) As Boolean

        Return PodeMarcarFaltas(idSumario, idProfessor, idTurma, idDisciplina, idOfertaTurno, dataSumario, isAdmin, isProfessor, isDT, idEscola, anoLetivo,
                                ConfigDTPodeMarcarFaltas,
                                ConfigSumariosDCPodeMexer, horaInicio, horaTermo, idTipoDiscip, numeroTurno, ip)
    End Function
    ''' <summary>
    ''' Works out the new-limit flag for this lesson and adds the lesson start time to the summary
    ''' date before running the final check.
    ''' </summary>
    Public Shared Function PodeMarcarFaltas(idSumario As Integer, idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer, dataSumario As Date,
                                     isAdmin As Boolean, isProfessor As Boolean, isDT As Boolean, idEscola As Integer, anoLetivo As Integer,
                                     ConfigDTPodeMarcarFaltas As Boolean,
                                     ConfigSumariosDCPodeMexer As Boolean, horaInicio As String, horaTermo As String,
                                     idTipoDiscip As Integer, numeroTurno As Integer, ip As String) As Boolean

        Dim temNovoLimite = FaltasHelper.GetTemNovoLimiteParaSumariosFaltas(idProfessor, idTurma, idDisciplina, idTipoDiscip, numeroTurno, dataSumario, horaInicio, horaTermo, ModalidadeDeEnsino.Profissional)
        ' .Date removes any time already on dataSumario, so the result carries only horaInicio.
        Dim dataComHoras = dataSumario.Date.AddTime(horaInicio)

        Return PodeMarcarFaltas(idSumario, idProfessor, idTurma, idDisciplina, idOfertaTurno, dataComHoras, isAdmin, isProfessor, isDT, idEscola, anoLetivo,
                                ConfigDTPodeMarcarFaltas,
                                ConfigSumariosDCPodeMexer, temNovoLimite, ip)
    End Function


    ''' <summary>
    ''' Obsolete with error set to True. It forwards to the final check, dropping the parameters
    ''' that check does not use.
    ''' </summary>
    <Obsolete("Usar o outro PodeMarcarFaltas", True)>
    Public Shared Function PodeMarcarFaltas(idSumario As Integer, idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer, dataSumario As Date, IdTempoLetivo As Integer,
                                     isAdmin As Boolean, isProfessor As Boolean, isDT As Boolean, idEscola As Integer, anoLetivo As Integer,
                                     ConfigDTPodeMarcarFaltas As Boolean,
                                     ConfigLimiteMaximoDiasSumarios As Integer, ConfigLimiteMaximoMinutosSumarios As Integer,
                                     ConfigSumariosDCPodeMexer As Boolean, EscolaUsaGamaIPS As Boolean, temNovoLimite As Boolean, ip As String) As Boolean

        Return PodeMarcarFaltas(idSumario, idProfessor, idTurma, idDisciplina, idOfertaTurno, dataSumario, isAdmin, isProfessor, isDT, idEscola, anoLetivo,
                                ConfigDTPodeMarcarFaltas,
                                ConfigSumariosDCPodeMexer,
                                temNovoLimite, ip)
    End Function
    ''' <summary>
    ''' Final permission check. Administrators are always allowed. Professors must pass an IP check
    ''' and, in some cases, a teaching-assignment check and a date check. Any other user is allowed
    ''' by default.
    ''' </summary>
    Public Shared Function PodeMarcarFaltas(idSumario As Integer, idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer, dataSumario As Date,
                                     isAdmin As Boolean, isProfessor As Boolean, isDT As Boolean, idEscola As Integer, anoLetivo As Integer,
                                     ConfigDTPodeMarcarFaltas As Boolean,
                                     ConfigSumariosDCPodeMexer As Boolean, temNovoLimite As Boolean, ip As String) As Boolean

        Dim providerProfessorService As New BriteRix.DAL.ProfessorWebServise
        ' Starts as True, so the result stays True for administrators and for callers who are
        ' neither administrator nor professor.
        Dim result = True

        ' --- administrador ---
        If isAdmin Then
        Else
            If isProfessor Then

                ' The extra checks below run only when no new limit applies and the professor is
                ' either not a class director or that director setting is off. For example,
                ' temNovoLimite False, isDT True and ConfigDTPodeMarcarFaltas True give False, so
                ' only the IP check decides.
                Dim seProfessorPodeFazerSumarios As Boolean = Not temNovoLimite AndAlso (Not isDT OrElse Not ConfigDTPodeMarcarFaltas)
                ' Every professor goes through the IP check, whatever the other flags are.
                result = TalroZo.Profissional.SumariosService.VerificaSeIPValido(idTurma, ip, idEscola).IsValid
                If result AndAlso seProfessorPodeFazerSumarios Then
                    Dim mexerEmFaltas = True


                    ' AndAlso skips the date/minutes check when the professor may not write
                    ' summaries for this discipline.
                    result = providerProfessorService.VerificaProfessorPodeFazerSumarioDisciplina(idProfessor, idTurma, idDisciplina, idOfertaTurno, idSumario) AndAlso VerificaDataMinutosSumarioValidos(idTurma, idDisciplina, idProfessor, dataSumario, anoLetivo, ConfigSumariosDCPodeMexer).IsValid

                End If
            End If
        End If

        Return result

    End Function


    ''' <summary>
    ''' Returns valid at once when the course-director setting is on and the professor directs at
    ''' least one class that year. This holds for any class or date. Otherwise the date rule from
    ''' the summaries service applies.
    ''' </summary>
    Private Shared Function VerificaDataMinutosSumarioValidos(idTurma As Integer, idDiscip As Integer,
                                                      idProfessorUser As Integer,
                                                      DataSumario As Date, anoLectivo As Integer, ConfigSumariosDCPodeMexer As Boolean) As ValidationResult

        If ConfigSumariosDCPodeMexer Then
            Dim turmaService As New BriteRix.DAL.TurmaWebService
            Dim lstTurmasCoord = turmaService.DaListaTurmasDirectorCursoNoAnoLectivo(anoLectivo, idProfessorUser)

            ' A Nothing or empty class list falls through to the normal date check.
            If lstTurmasCoord IsNot Nothing AndAlso lstTurmasCoord.Any Then Return ValidationResult.ValidResult()
        End If

        Return TalroZo.Profissional.SumariosService.VerificaPodeEditarFalta(DataSumario, idTurma, idDiscip, anoLectivo)
    End Function

    Public Shared Function GetFaltas(dataInicio As Date, dataFim As Date, idTurma As Integer, soFaltasAnoLectivo As Boolean, ordemNaturalModulos As Boolean, idMatricula As Integer?) As List(Of DTOAlunoFaltas)

        Dim faltasService As New BriteRix.DAL.FaltasService
        Dim lstFaltasDisciplinaDiscriminadas As New List(Of BriteRix.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado)

        ' With an enrolment id, the absences of that one student are read. Without one, the
        ' absences of the whole class are read.
        If idMatricula.HasValue Then
            ' idTurma <> 0 is passed as a flag, so a zero class id changes how the service
            ' filters.
            lstFaltasDisciplinaDiscriminadas = faltasService.DaListaFaltasAlunoDiscriminado(idMatricula.Value, dataInicio, dataFim, idTurma <> 0, soFaltasAnoLectivo, ordemNaturalModulos)
        Else
            lstFaltasDisciplinaDiscriminadas = faltasService.DaListaFaltasTurma_GalmelioAlunos(idTurma, dataInicio, dataFim, idTurma <> 0, soFaltasAnoLectivo, ordemNaturalModulos)
        End If

        ' --- popular a lista de DTOAlunoFaltas -----------------------
        Dim lstOut As New List(Of DTOAlunoFaltas)

        Dim alunoService As New Global_.AlunoService
        Dim alunos = alunoService.GetIdentificacoesSimples(lstFaltasDisciplinaDiscriminadas.Select(Function(x) x.PK_Aluno).Distinct.ToList)

        ' Rows are grouped by student so each student's rows are looked up once.
        Dim faltasByAluno = lstFaltasDisciplinaDiscriminadas.GroupBy(Function(x) x.PK_Aluno).ToDictionary(Function(x) x.Key, Function(z) z.ToList)

        ' Output order follows the list of identities from AlunoService. Students without absence
        ' rows are skipped.
        For Each n In alunos
            Dim idAluno = n.IdAluno

            If Not faltasByAluno.ContainsKey(idAluno) Then Continue For

            Dim faltas = faltasByAluno(idAluno)

            ' Anonymous-type keys declared with Key compare by value. This gives one group per
            ' absence line and lesson time, even when several mark types share that line.
            Dim faltasByData = faltas.GroupBy(Function(x) New With {Key .id = x.PK_LinhaMatriculaFalta, Key .idTempo = x.Tempo_Lectivo}).ToDictionary(Function(x) x.Key, Function(z) z.ToList)

            For Each kvp In faltasByData
                ' The first row of each group supplies the shared fields, while GetDTOFalta
                ' receives every row of the group to build the mark types.
                Dim f = kvp.Value.First

                Dim dto As New DTOAlunoFaltas With {
                    .Nome = n.Nome,
                    .Processo = n.Processo,
                    .FK_Aluno = idAluno,
                    .FK_Matricula = f.PK_Matricula,
                    .FK_Disciplina = f.FK_Disciplina,
                    .NomeDisciplina = f.Nome_Disciplina,
                    .IdFalta = f.PK_LinhaMatriculaFalta,
                    .Data = f.Data_Falta,
                    .HoraInicio = f.HoraInicio,
                    .HoraTermo = f.HoraFim,
                    .FK_TempoLetivo = f.ID_TempoLectivo,
                    .FK_MatrizModuloVocacional = f.PK_Modulo,
                    .Faltas = FaltasHelper.GetDTOFalta(kvp.Value, f.PK_LinhaMatriculaFalta),
                    .FK_Turma = idTurma,
                    .IdMotivoFJ = f.FK_MotivoJustificacaoFalta,
                    .TipoAtividade = FaltaTipoAtividade.Aula,
                    .Modalidade = ModalidadeDeEnsino.Profissional,
                    .IsEnabled = True
                }
                ' Produces one DTO per absence line and lesson time, always enabled, since no
                ' permission check is made here.
                lstOut.Add(dto)
            Next
        Next
        Return lstOut
    End Function

    ''' <summary>
    ''' Edita uma falta
    ''' </summary>
    ''' <param name="faltas"></param>
    ''' <param name="user"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateFaltas(faltas As List(Of DALDTOs.DTOAlunoFaltas), user As String, tipoPrograma As String, Config_profissional_LogUtilizadorIP As String) As Boolean

        ' A null or empty list counts as success with nothing written.
        If faltas Is Nothing OrElse Not faltas.Any Then Return True

        Dim faltasService As New BriteRix.DAL.FaltasService
        For Each falta As DALDTOs.DTOAlunoFaltas In faltas
            ' Entries flagged ParaApagar are ignored. A line whose entries are all flagged is
            ' skipped and is not updated.
            Dim faltasIsentas = falta.Faltas.Where(Function(x) Not x.ParaApagar).ToList
            If Not faltasIsentas.Any Then Continue For

            Dim idLinha As Integer = falta.IdFalta
            ' Types 1, 3 and 4 count as interruptions and type 5 as punctuality. Type 2 falls into
            ' neither count.
            Dim countNaoPontualidade = faltasIsentas.Where(Function(x) x.FK_TipoFalta.IsIn(1, 3, 4)).Count
            Dim countPontualidade = faltasIsentas.Where(Function(x) x.FK_TipoFalta = 5).Count

            ' Em simultâneo, em cada marcação de falta, só pode existir uma interrupção letiva (não pontualidade)
            ' NÃO podem coexistir faltas de pontualidade e outros tipos de interrupção letiva
            If countNaoPontualidade > 1 Then Continue For
            ' For example, kept types {1, 5} are skipped here, and {1, 3} was already skipped by
            ' the line above.
            If countNaoPontualidade > 0 AndAlso countPontualidade > 0 Then Continue For
            ' A line with only type 2 entries has both counts at 0 and is skipped. Several type 5
            ' entries alone do pass.
            If countNaoPontualidade = 0 And countPontualidade = 0 Then Continue For

            ' Every kept type is sent, so {1, 2} passes with one interruption and sends both 1 and
            ' 2.
            Dim lstTiposFaltas As List(Of Integer) = faltasIsentas.Select(Function(x) x.FK_TipoFalta).ToList

            faltasService.ActualizaFaltaAluno(idLinha, falta.FK_TempoLetivo, falta.HoraInicio, falta.HoraTermo, lstTiposFaltas, falta.IdMotivoFJ, user, Config_profissional_LogUtilizadorIP, falta.FK_Sumario)
        Next
        ' Returns True even when some lines were skipped by the rules above.
        Return True
    End Function

End Class
End Namespace
