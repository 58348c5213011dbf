' Reads and writes absences for the recurrent teaching mode and turns service DTOs into the app's
' AlunoFaltas, TotaisDeFaltas and FaltaAlunoDetalhe models. Summary-based saves first pass a
' permission check (PodeGravarFaltas) that combines the active school year, the Configuracao of
' school 1 and the caller's IP. Class-level editing and justifying rely on whether the professor
' is the class director or an admin, and each row gets its edit permissions from
' FaltasRegular.SetPermissoesEdicao. The totals methods come in two overloads: a convenience one
' that resolves the enrolment, the director flag and today's date, and one that builds one total
' per discipline.
Option Strict On

Imports TalroZo.AppServices.Models

Namespace AppServices.GalmelioApp
Public Class FaltasRecorrente


    ''' <summary>
    ''' An empty or Nothing list counts as success, so no permission check or service call happens.
    ''' Otherwise the DTOs are sent with the literal "WebApi" as source, and the service's Boolean
    ''' becomes the result, with a fixed message only on failure.
    ''' </summary>
    Public Shared Function SaveFaltasSumario(s As SumarioModel, faltas As List(Of AlunoFaltas), user As String, ip As String) As ValidationResult
        If faltas Is Nothing OrElse Not faltas.Any Then Return ValidationResult.ValidResult()
        If Not PodeGravarFaltas(s, ip) Then Return ValidationResult.NotValidResult("Não é possível gravar as faltas.")

        Dim faltasDTO As List(Of DALDTOs.DTOAlunoFaltas) = AlunoFaltas.ToDTOAlunoFaltas(faltas)
        Dim result As Boolean = RecorrenteAPIService.SaveFaltasBySumario(faltasDTO, user, "WebApi")
        Dim message As String = ""
        If Not result Then message = "Não foi possível gravar as faltas."

        Return New ValidationResult(result, message)
    End Function

    ''' <summary>
    ''' Asks the service whether absences may be marked for this summary. Inputs are the summary's
    ''' keys and date, the active recurrent school year of school 1, that school's maximum days for
    ''' writing a summary and IP-range setting, and the caller's IP.
    ''' </summary>
    Private Shared Function PodeGravarFaltas(s As SumarioModel, ip As String) As Boolean
        Dim ID_EscolaActivas As Integer = 1
        Dim anoLetivo As Integer = TalroZo.GLOBAL_.AnoLetivoService.GetAnoLectivoAtivo(ID_EscolaActivas, ModalidadeDeEnsino.Recorrente, MilaLia.Core.Shared.AppItem.Recorrente)

        Dim config As New GalmelioRecorrenteDAL.DAL.Configuracao(1)

        Return RecorrenteAPIService.PodeMarcarFaltas(s.Id, s.FK_Professor, s.FK_Turma, s.FK_Disciplina, s.FK_OfertaTurno, s.DataSumario, False, True, ID_EscolaActivas, anoLetivo, config.NumeroMaximoDiasParaFazerSumario, config.UsarGamaIPs, ip)
    End Function

    ''' <summary>
    ''' The period, the "number on roll = process number" flag and the summary's joint-lesson and
    ''' shift data are all passed to the service. The result is always a valid result, even when the
    ''' service returns no rows.
    ''' </summary>
    Public Shared Function GetFaltasSumario(s As SumarioModel, ip As String) As ValidationResult(Of List(Of AlunoFaltas))
        Dim faltas As New List(Of AlunoFaltas)
        Dim ID_EscolaActivas As Integer = 1
        Dim config As New GalmelioRecorrenteDAL.DAL.Configuracao(1)
        Dim idPeriodoAtivo As Integer = GLOBAL_.Recorrente.RecorrenteAnoLetivoService.GetPeriodoAtivo()
        Dim NumeroNaPautaProcesso As Boolean = config.NumeroNaPautaProcesso
        Dim isSumarios As Boolean = True
        Dim lista As List(Of DALDTOs.DTOAlunoFaltas) = RecorrenteAPIService.GetFaltas(s.Id, s.FK_OfertaTurno, s.FK_Professor, s.FK_Turma, s.FK_Disciplina, s.IdModulo, s.FK_TempoLectivo, s.DataSumario, s.SumarioAulasConjuntas, s.GetOfertaTurnoAsTuple(), NumeroNaPautaProcesso, idPeriodoAtivo)
        faltas = AlunoFaltas.FromDTOAlunoFaltas(lista, Not isSumarios, "")
        Return ValidationResult(Of List(Of AlunoFaltas)).ValidResult(faltas)
    End Function

    ''' <summary>
    ''' A non-admin who is not the class director only sees rows for students that
    ''' GetAlunosTurmaProfessor lists for that professor, and the filter runs only when rows exist.
    ''' Edit rights go to admins and directors.
    ''' </summary>
    Public Shared Function GetFaltasTurmaEdicao(isAdmin As Boolean, idProf As Integer, inicioPeriodoAtivo As Date,
                                                idTurma As Integer, dataInicio As Date, dataFim As Date,
                                                tiposFaltaObrigatorios As List(Of Integer)) As ValidationResult(Of List(Of AlunoFaltas))
        Dim faltas As New List(Of AlunoFaltas)
        Dim isDirectorTurma As Boolean = API.Turmas.TurmaRegularService.IsDiretorTurma(idProf, MilaLia.Core.Shared.AppItem.Recorrente, idTurma)
        Dim isSumarios As Boolean = True
        Dim lista As List(Of DALDTOs.DTOAlunoFaltas) = API.Recorrente.RecorrenteFaltasService.GetFaltas(idTurma, Nothing, dataInicio, dataFim)
        If lista.Any AndAlso Not isDirectorTurma AndAlso Not isAdmin Then
            ' The student ids go into a HashSet, so the RemoveAll below does one lookup per row
            ' instead of scanning the student list each time.
            Dim idsAlunosDaDisciplinaDoProfessor As HashSet(Of Integer) = New HashSet(Of Integer)((From x In AlunosService.GetAlunosTurmaProfessor(MilaLia.Core.Shared.AppItem.Recorrente, idTurma, idProf, False) Select x.FK_Aluno).Distinct())
            lista.RemoveAll(Function(x) Not idsAlunosDaDisciplinaDoProfessor.Contains(x.FK_Aluno))
        End If
        Dim podeEditar As Boolean = If(isAdmin, True, isDirectorTurma)
        For Each item In lista
            Dim f As AlunoFaltas = AlunoFaltas.FromDTOAlunoFaltas(item, False, "", "")
            ' Adds the required absence types the row lacks before permissions are applied, so
            ' each returned row carries every required type.
            f.AddTiposFaltaQueNaoExistam(tiposFaltaObrigatorios)
            InovarApp.FaltasRegular.SetPermissoesEdicao(f, podeEditar, isAdmin, isDirectorTurma, isSumarios, inicioPeriodoAtivo)
            faltas.Add(f)
        Next
        Return ValidationResult(Of List(Of AlunoFaltas)).ValidResult(faltas)
    End Function

    ''' <summary>
    ''' Same empty-list rule as SaveFaltasSumario, but with no permission check here. The caller
    ''' must already have limited the rows to editable ones.
    ''' </summary>
    Public Shared Function SaveFaltasTurma(faltas As List(Of AlunoFaltas)) As ValidationResult
        If faltas Is Nothing OrElse Not faltas.Any Then Return ValidationResult.ValidResult()
        Dim faltasDTO As List(Of DALDTOs.DTOAlunoFaltas) = AlunoFaltas.ToDTOAlunoFaltas(faltas)
        Dim result As Boolean = API.Recorrente.RecorrenteFaltasService.UpdateFaltas(faltasDTO)
        Dim message As String = ""
        If Not result Then message = "Não foi possível gravar as faltas."
        Return New ValidationResult(result, message)
    End Function

    ''' <summary>
    ''' Only admins or class directors get through. Anyone else gets a not-valid result with an
    ''' empty list. idMatricula may be Nothing, which passes the service no enrolment filter.
    ''' </summary>
    Public Shared Function GetFaltasTurmaJustificar(isAdmin As Boolean, idProf As Integer, inicioPeriodoAtivo As Date,
                                                    idTurma As Integer, dataInicio As Date, dataFim As Date,
                                                    idMatricula As Integer?) As ValidationResult(Of List(Of AlunoFaltas))
        Dim faltas As New List(Of AlunoFaltas)
        Dim isDirectorTurma As Boolean = API.Turmas.TurmaRegularService.IsDiretorTurma(idProf, MilaLia.Core.Shared.AppItem.Recorrente, idTurma)
        Dim podeEditar As Boolean = If(isAdmin, True, isDirectorTurma)
        If Not podeEditar Then Return ValidationResult(Of List(Of AlunoFaltas)).NotValidResult("O utilizador não tem permissões para aceder a esta funcionalidade.", faltas)

        Dim isSumarios As Boolean = True
        Dim lista As List(Of DALDTOs.DTOAlunoFaltas) = API.Recorrente.RecorrenteFaltasService.GetFaltas(idTurma, idMatricula, dataInicio, dataFim)
        For Each item In lista
            ' Rows not justifiable are dropped first. Rows still disabled after
            ' SetPermissoesEdicao (for example, before inicioPeriodoAtivo) are dropped at the end
            ' of the loop.
            If Not InovarApp.FaltasHelper.IsFaltaJustificavel(item) Then Continue For
            Dim f As AlunoFaltas = AlunoFaltas.FromDTOAlunoFaltas(item, False, "", "")
            InovarApp.FaltasRegular.SetPermissoesEdicao(f, podeEditar, isAdmin, isDirectorTurma, isSumarios, inicioPeriodoAtivo)
            If f.IsEnabled Then faltas.Add(f)
        Next
        Return ValidationResult(Of List(Of AlunoFaltas)).ValidResult(faltas)
    End Function


    Public Shared Function GetTotaisFaltasAlunoDisciplinas(idProf As Integer, idaluno As Integer, idTurma As Integer, anoLetivo As Integer, inicio1p As Date, fim3p As Date) As List(Of TotaisDeFaltas)
        Dim aluno As New RecorrenteService.Services.AlunoService
        Dim matricula As New RecorrenteService.Services.MatriculaService
        Dim turma As New RecorrenteService.Services.TurmaService

        ' The enrolment is looked up from the student and class pair.
        Dim idMAtricula As Integer = matricula.DaIDMatriculaAluno(idaluno, idTurma)
        Dim config As New GalmelioRecorrenteDAL.DAL.Configuracao(1)

        Dim fim As Date = Date.Now.Date
        ' The director flag is passed as checkLimiteFaltas, so only a class director sees
        ' disciplines marked as over the absence limit.
        Dim isDirector As Boolean = New RecorrenteService.Services.TurmaService().VerificaDirectorTumaDaTurma(idTurma, idProf)

        Return GetTotaisFaltasAlunoDisciplinas(idTurma, idaluno, idMAtricula, fim, anoLetivo, inicio1p, fim3p, config.TotalFaltasPorAnoLectivo, isDirector)
    End Function

    ''' <summary>
    ''' Returns one TotaisDeFaltas per discipline row from PreencheFaltasAlunoTurma, counted up to
    ''' diaLimite. If the service returns Nothing, or every row has SitDisciplina "NF", the list
    ''' comes back empty.
    ''' </summary>
    Public Shared Function GetTotaisFaltasAlunoDisciplinas(idTurma As Integer, idAluno As Integer, idMAtricula As Integer, diaLimite As Date, anoLetivo As Integer, inicio1p As Date, fim3p As Date, TotalFaltasPorAnoLectivo As Boolean, checkLimiteFaltas As Boolean) As List(Of TotaisDeFaltas)
        Dim faltas As New List(Of TotaisDeFaltas)

        Dim ID_EscolaActivas As Integer = 1

        Dim FaltasService As New RecorrenteService.Services.FaltasService()
        Dim lista As List(Of RecorrenteService.DALDTOs.DTOFaltasAlunoDirectorTurma) = FaltasService.PreencheFaltasAlunoTurma(diaLimite, idAluno, idMAtricula, idTurma, anoLetivo, TotalFaltasPorAnoLectivo)
        If lista Is Nothing OrElse Not lista.Any(Function(x) x.SitDisciplina <> "NF") Then Return faltas

        ' The per-student limit data is fetched even when checkLimiteFaltas is False. It is only
        ' read inside the If below.
        Dim lista_Aluno As List(Of RecorrenteService.DALDTOs.DTOAlunoDisciplinasLimiteFaltas) = RecorrenteAPIService.GetAlunosParaLimiteFaltas(ID_EscolaActivas, idTurma, TotalFaltasPorAnoLectivo, inicio1p, fim3p)
        Dim listaDisciplinas As List(Of Integer) = New List(Of Integer)
        If checkLimiteFaltas Then
            If lista_Aluno IsNot Nothing Then
                ' Only this student's entry matters. If there is none, listaDisciplinas stays
                ' empty and no discipline is marked Excedeu.
                Dim Aluno_ As RecorrenteService.DALDTOs.DTOAlunoDisciplinasLimiteFaltas = lista_Aluno.Find(Function(x) x.FK_Aluno = idAluno)
                If Aluno_ IsNot Nothing Then
                    listaDisciplinas = Aluno_.Lista_Disciplinas
                End If
            End If
        End If

        For Each item In lista
            Dim valor As Integer

            valor = Math.Max(item.FaltaI - item.Faltas_RecuperaI, 0)
            Dim isAcima3Faltas As TipoPercentagemFaltas = TipoPercentagemFaltas.Nenhum

            If checkLimiteFaltas Then
                If listaDisciplinas.Contains(item.IDDisciplina) Then isAcima3Faltas = TipoPercentagemFaltas.Excedeu
            End If

            ' The two zeros and the empty string fill fields this mode does not supply. The raw
            ' FaltaI goes in, not the clamped valor.
            Dim f As New TotaisDeFaltasItem(item.Disciplina, item.FaltaI, item.FaltaJ, item.FaltaM, item.FaltaD, 0, 0, item.Faltas_RecuperaI, item.Faltas_RecuperaJ, item.FaltaMx, "", isAcima3Faltas, True)
            Dim totalFaltas As TotaisDeFaltas = TotaisDeFaltas.FromAulaRecorrente(idTurma, item.IDDisciplina, idMAtricula, f)
            faltas.Add(totalFaltas)
        Next

        Return faltas
    End Function

    ''' <summary>
    ''' Lists each absence of one enrolment in one discipline, from the start of the class's active
    ''' school year up to today. The per-year or per-period total setting of school 1 is passed
    ''' along.
    ''' </summary>
    Public Shared Function GetFaltasDetalhesAlunoDisciplina(dados As TotaisDeFaltas.DadosParaDetalhes) As List(Of FaltaAlunoDetalhe)
        Dim ID_EscolaActivas As Integer = 1
        Dim config As New GalmelioRecorrenteDAL.DAL.Configuracao(ID_EscolaActivas)
        Dim ano As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites = TalroZo.GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(dados.IdTurma, ModalidadeDeEnsino.Recorrente, MilaLia.Core.Shared.AppItem.Recorrente)
        Dim alvo As Date = ano.Inicio
        Dim hoje As Date = Date.Now.Date

        Dim pesquisa As New RecorrenteService.Services.FaltasService()
        Dim lista As List(Of RecorrenteService.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado) = pesquisa.DaListaFaltasAlunoDisciplinaDiscriminado(dados.IdMatricula, dados.IdDisciplina, alvo, hoje, config.TotalFaltasPorAnoLectivo)
        Return (From f In lista Select FaltaAlunoDetalhe.FromDTO(f)).ToList()
    End Function

End Class
End Namespace
