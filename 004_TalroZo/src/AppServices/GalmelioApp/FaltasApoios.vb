' Reads and saves students' absences for a lesson summary, and gets the details of absences from
' support groups. Reading and saving through a summary both resolve the active school year and
' then run a permission check. A professional rule or a regular rule is chosen from the
' application and the teaching mode. On reading, the check only decides whether the list comes
' back read-only. On saving, a failed check rejects the whole save. SaveFaltasAlunos saves with no
' check and no summary data. The detail methods pick the regular or professional service and map
' the results to FaltaAlunoDetalhe.
Imports System.Web
Imports InovarDal.DAL_EB
Imports InovarDal.DALIDENT
Imports MilaLia.Avaliacoes
Imports BriteRix
Imports TalroZo.DALDTOs

Namespace AppServices.GalmelioApp
Public Class FaltasApoios
#Region "Faltas"
  Public Shared Function GetFaltas(s As Models.SumarioModel, ip As String) As ValidationResult(Of List(Of AppServices.Models.AlunoFaltas))
    Dim listaFaltas As New List(Of AppServices.Models.AlunoFaltas)
    Dim anoLetivo As Integer = GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(0, s.ModalidadeDeEnsino, s.Aplicacao).AnoLectivo
    ' Permission is worked out before the absences are loaded. Its negation goes to
    ' FromDTOAlunoFaltas, so when saving is not allowed the rows get True for that argument.
    Dim podeGravar As Boolean = PodeGravarFaltas(s, anoLetivo, ip)
    Dim ordenacaoPersonalizadaSeparadoresSexo = True
    ' The sort flag is always True here. The date, start time, end time, lesson slot and support
    ' groups from the summary decide which absences are loaded.
    Dim dtoFaltas As List(Of DTOAlunoFaltas) = TalroZo.Faltas.FaltasSumariosApoios.GetFaltas(s.Aplicacao, anoLetivo, False, s.FK_Professor, s.FK_Disciplina, s.DataSumario, s.HoraInicio, s.HoraTermo, s.FK_TempoLectivo, s.GruposApoio, ordenacaoPersonalizadaSeparadoresSexo)
    listaFaltas = AppServices.Models.AlunoFaltas.FromDTOAlunoFaltas(dtoFaltas, Not podeGravar, "")
    Return ValidationResult(Of List(Of AppServices.Models.AlunoFaltas)).ValidResult(listaFaltas)
  End Function

  Public Shared Function SaveFaltasSumario(s As Models.SumarioModel, faltas As List(Of Models.AlunoFaltas), user As String, ip As String) As ValidationResult
    ' A null or empty list counts as success at once, with no year lookup, no permission check and
    ' no database write.
    If faltas Is Nothing OrElse Not faltas.Any Then Return ValidationResult.ValidResult
    Dim anoLetivo As Integer = GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(0, s.ModalidadeDeEnsino, s.Aplicacao).AnoLectivo
    If Not PodeGravarFaltas(s, anoLetivo, ip) Then
      Return ValidationResult.NotValidResult("Não é possível gravar as faltas.")
    End If
    ' This overload copies the summary's date, times and lesson slot into each row.
    ' SaveFaltasAlunos uses the overload without them.
    Dim dtoFaltas As List(Of DTOAlunoFaltas) = Models.AlunoFaltas.ToDTOAlunoFaltas(faltas, s.DataSumario, s.HoraInicio, s.HoraTermo, s.FK_TempoLectivo)
    Dim isOk As Boolean = TalroZo.Faltas.FaltasSumariosApoios.SaveFaltas(s.Aplicacao, dtoFaltas, user, ip)
    If Not isOk Then
      ' Only a failed save gets an error message. Success returns a valid result with an empty
      ' message.
      Return New ValidationResult(isOk, "Não foi possível gravar as faltas.")
    End If

    Return New ValidationResult(isOk, "")
  End Function

  ''' <summary>
  ''' Admin is always False, so the rules are applied as for an ordinary teacher. An Id above 0
  ''' means the summary already exists and counts as editing. The professional rule is used when
  ''' either the application or the teaching mode is professional. For example, the Regular app with
  ''' a professional mode still takes the professional path, while Recorrente with any other mode
  ''' takes the regular one.
  ''' </summary>
  Private Shared Function PodeGravarFaltas(s As Models.SumarioModel, anoLetivo As Integer, ip As String) As Boolean
    Dim idEscola As Integer = 1 'nas apps sempre "a 1" pois sao para um so colegio
    Dim admin As Boolean = False
    Dim edicao As Boolean = s.Id > 0
    If s.Aplicacao = MilaLia.Core.Shared.AppItem.Profissional OrElse s.ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then
      Return PodeGravarFaltasProfissional(s, ip, admin, edicao, idEscola, anoLetivo)
    Else
      Return PodeGravarFaltasRegular(s, ip, admin, edicao, idEscola)
    End If
  End Function

  Private Shared Function PodeGravarFaltasRegular(s As Models.SumarioModel, ip As String, isAdmin As Boolean, edicao As Boolean, idEscola As Int32) As Boolean
    Dim configsRegular As GalmelioAppConfigsRegular = GalmelioAppHelper.GetConfigsRegular(idEscola)
    ' The time is dropped with .Date before HoraInicio is added. For example, a summary dated 10
    ' March with HoraInicio 08:30 gives a lesson start of 10 March 08:30, which is the time the
    ' rule checks the deadlines against.
    Dim dataInicioLectivo As DateTime = s.DataSumario.Date.AddTime(s.HoraInicio)

    Dim configAppManager As New ConfigGalmelioAlunosManager(MilaLia.Core.Shared.AppItem.Regular)
    ' The True argument is passed as is, and the result goes to the rule as the flag for a summary
    ' marked before the lesson.
    Dim sumarioMarcadoAntesDaAula As Boolean = configAppManager.PontualidadeSumarioPermitida(True)

    ' The day and minute limits come from the regular settings for school 1. Only IsValid is kept,
    ' so the rule's reason for refusing is dropped. The ip argument is not used on this path.
    Dim pode As Boolean = TalroZo.Faltas.FaltasSumariosApoios.PodeMarcarFaltasRegular(isAdmin,
                                                                              dataInicioLectivo,
                                                                              s.FK_Disciplina,
                                                                              edicao,
                                                                              sumarioMarcadoAntesDaAula,
                                                                              s.GruposApoio,
                                                                              s.FK_Professor,
                                                                              configsRegular.NumeroMaximoDiasParaFazerSumarioNaoLetivo,
                                                                              configsRegular.NumeroMaximoMinutosParaFazerSumarioNaoLetivo).IsValid
    Return pode
  End Function

  ''' <summary>
  ''' The professional rule also receives the school year, the summary Id instead of the editing
  ''' flag, the school id, the IP-range setting and the client ip. This path is the only one where
  ''' ip affects permission.
  ''' </summary>
  Private Shared Function PodeGravarFaltasProfissional(s As Models.SumarioModel, ip As String, isAdmin As Boolean, edicao As Boolean, idEscola As Int32, anoLetivo As Integer) As Boolean
    Dim configsProfissional As GalmelioAppConfigsProfissional = GalmelioAppHelper.GetConfigsProfissional(idEscola)
    Dim dataInicioLectivo As DateTime = s.DataSumario.Date.AddTime(s.HoraInicio)
    Dim configAppManager As New ConfigGalmelioAlunosManager(MilaLia.Core.Shared.AppItem.Profissional)
    Dim sumarioMarcadoAntesDaAula As Boolean = configAppManager.PontualidadeSumarioPermitida(True)
    Dim pode As Boolean = TalroZo.Faltas.FaltasSumariosApoios.PodeMarcarFaltasProfissional(isAdmin,
                                                                                   anoLetivo,
                                                                                   dataInicioLectivo,
                                                                                   s.Id,
                                                                                   s.FK_Disciplina,
                                                                                   sumarioMarcadoAntesDaAula,
                                                                                   s.GruposApoio,
                                                                                   s.FK_Professor,
                                                                                   idEscola,
                                                                                   configsProfissional.ConfigLimiteMaximoDiasSumarios,
                                                                                   configsProfissional.ConfigLimiteMaximoMinutosSumarios,
                                                                                   configsProfissional.EscolaUsaGamaIPS,
                                                                                   ip).IsValid
    Return pode
  End Function

  ''' <summary>
  ''' No permission check is done and no summary data is added. The rows are converted as they are
  ''' and saved for the given application.
  ''' </summary>
  Public Shared Function SaveFaltasAlunos(aplicacao As MilaLia.Core.Shared.AppItem, faltas As List(Of Models.AlunoFaltas), user As String, ip As String) As ValidationResult
    If faltas Is Nothing OrElse Not faltas.Any Then Return ValidationResult.ValidResult
    Dim dtoFaltas As List(Of DTOAlunoFaltas) = Models.AlunoFaltas.ToDTOAlunoFaltas(faltas)
    Dim isOk As Boolean = TalroZo.Faltas.FaltasSumariosApoios.SaveFaltas(aplicacao, dtoFaltas, user, ip)
    If Not isOk Then
      Return New ValidationResult(isOk, "Não foi possível gravar as faltas.")
    End If

    Return New ValidationResult(isOk, "")
  End Function

#End Region

#Region "Faltas Apoios"

  ''' <summary>
  ''' Only Regular and Profissional are handled, and any other AppItem, Recorrente included, gets an
  ''' empty list.
  ''' </summary>
  Public Shared Function GetDetalhesFaltasAlunoApoioPorAplicacao(dados As Models.TotaisDeFaltas.DadosParaDetalhes) As List(Of Models.FaltaAlunoDetalhe)
    If dados.AppItem = MilaLia.Core.Shared.AppItem.Regular Then
      Return GetDetalhesFaltasAlunoApoioRegular(dados)
    ElseIf dados.AppItem = MilaLia.Core.Shared.AppItem.Profissional Then
      Return GetDetalhesFaltasAlunoApoioProfissional(dados)
    Else
      Return New List(Of Models.FaltaAlunoDetalhe)
    End If
  End Function

  ''' <summary>
  ''' The regular lookup finds the student by IdMatricula, together with the subject, the support
  ''' teacher and the group.
  ''' </summary>
  Public Shared Function GetDetalhesFaltasAlunoApoioRegular(dados As Models.TotaisDeFaltas.DadosParaDetalhes) As List(Of Models.FaltaAlunoDetalhe)
    Dim fService As New TalroZo.EnsinoBasico.ApoiosService
    Dim faltas As List(Of TalroZo.DALDTOs.DTOFaltasAluno) =
      fService.DaListaFaltasApoioAluno(
              dados.IdDisciplina,
              dados.IdProfessorApoio,
              dados.GrupoApoio,
              dados.IdMatricula)
    Return (From f In faltas Select Models.FaltaAlunoDetalhe.FromDTO(f)).ToList
  End Function

  Public Shared Function GetDetalhesFaltasAlunoApoioProfissional(dados As Models.TotaisDeFaltas.DadosParaDetalhes) As List(Of Models.FaltaAlunoDetalhe)
    ' The search window comes from the class: Item1 is the start date and Item2 is the end date.
    Dim datas = FaltasProfissional.GetDatasParaFaltasDetalhesAlunoDisciplina(dados.IdTurma)
    Dim dataInicio As Date = datas.Item1
    Dim dataFim As Date = datas.Item2
    Dim fService As New BriteRix.DAL.ApoiosService
    ' Unlike the regular path, this one finds the student by IdAluno and does not filter by
    ' support teacher.
    Dim faltas As List(Of BriteRix.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado) =
      fService.GetFaltasApoioAlunoDisciplinaDiscriminado(dados.IdAluno, dados.IdDisciplina, dados.GrupoApoio, dataInicio, dataFim)
    Return (From f In faltas Select Models.FaltaAlunoDetalhe.FromDTO(f)).ToList
  End Function

#End Region

End Class
End Namespace
