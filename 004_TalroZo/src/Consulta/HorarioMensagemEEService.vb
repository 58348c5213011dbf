' Records a message about one timetable slot and notifies by email the user linked to that slot's
' professor id. EnviaMensagem reads the slot from one of two data sources chosen by appItem and
' rejects slots dated before today. It then saves a HorarioMensagemEE row marked unread, formats a
' notice and sends it. MarcarComoLida later flips the same record's Lida flag and saves it again.
Imports InovarDal
Imports InovarDal.IdentDataConnection
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Shared
Imports BriteRix.DAL
Imports TalroZo.EnsinoBasico

Namespace Consulta
Public Class HorarioMensagemEEService
    ''' <summary>
    ''' Subject line of the notice sent by EnviaMensagem.
    ''' </summary>
    Public Const AssuntoMensagemInformacaoParaProfessor As String = "Informação remetida pelo encarregado de educação"
    ''' <summary>
    ''' Only the GalmelioAlunos and GalmelioConsulta values of appItem fill the slot fields below;
    ''' the rest of the method relies on them.
    ''' </summary>
    Public Shared Function EnviaMensagem(mensagem As String, idHorario As Int32, idMatricula As Int32, idAluno As Int32, appItem As AppItem, user As String, ip As String) As ValidationResult

        Dim idTurma As Int32
        Dim idDisciplina As Int32
        Dim idGOD As Int32
        Dim numeroTurno As Int32
        Dim idDisciplinaBd As Int32
        Dim dia As Date
        Dim horaInicio As String
        Dim horaTermo As String
        Dim idProfessor As Int32
        Dim idOfertaTurno As Int32
        Dim nomeDisciplina As String

        ' The two apps read the class from different stores. GalmelioAlunos takes the shift
        ' straight from the row, while GalmelioConsulta derives it further down.
        If appItem = MilaLia.Core.Shared.AppItem.GalmelioAlunos Then

            Dim horarioI As BriteRix.DAL.HorariosService.HorarioInovarAlunos = BriteRix.DAL.HorariosService.DaHorarioPeloPK(idHorario, True)
            idTurma = horarioI.FK_Turma
            idDisciplina = horarioI.FK_Disciplina
            idGOD = horarioI.FK_GrupoOpcaoDisciplinar
            numeroTurno = horarioI.NumeroTurno

            idDisciplinaBd = horarioI.FK_Disciplina
            dia = horarioI.Dia
            horaInicio = horarioI.HoraInicio
            horaTermo = horarioI.HoraTermo
            idProfessor = horarioI.FK_Professor
            ' In this branch the offering shift id is read straight from the slot's FK_Turno.
            idOfertaTurno = horarioI.FK_Turno
            nomeDisciplina = (New Disciplina(idDisciplinaBd)).NomeExtenso


        ElseIf appItem = MilaLia.Core.Shared.AppItem.GalmelioConsulta Then

            Dim horario As New GalmelioDal.DALIDENT.Horario(idHorario)
            idTurma = horario.Fk_Turma
            idDisciplina = horario.Fk_Disciplina
            idGOD = horario.Fk_GrupoOpcaoDisciplinar
            numeroTurno = horario.NumeroTurno

            idDisciplinaBd = horario.Fk_Disciplina
            dia = horario.Dia
            horaInicio = horario.HoraInicio
            horaTermo = horario.HoraTermo
            idProfessor = horario.Fk_Professor

            Dim srv As New TalroZo.EnsinoSecundario.MatriculaServiceNew
            ' Here the offering shift id is resolved from class, discipline, option group,
            ' discipline type and shift number.
            idOfertaTurno = srv.DaOfertaTurnoDaDisciplinaTurma(horario.Fk_Turma, horario.Fk_Disciplina, horario.Fk_GrupoOpcaoDisciplinar, horario.Fk_TipoDisciplina, horario.NumeroTurno)
            nomeDisciplina = (New GalmelioDal.DALENSINOBASICO.Disciplina(idDisciplinaBd)).NomeExtenso

        End If

        '--------------------------------
        'Não enviar mensagem se o dia da aula for anterior ao dia em que a mensagem vai ser enviada.
        '--------------------------------
        If dia.AddTime(horaInicio).Date < DateTime.Now.Date Then
            ' Reached only when the slot's day is before today. Because .Date drops the time, a
            ' slot earlier today still passes.
            Return ValidationResult.NotValidResult("Não é possível comunicar ao professor de uma aula que já iniciou")
        End If

        ' AplicacaoOrigem keeps which branch supplied the data, and Lida starts False until
        ' MarcarComoLida runs.
        Dim r As New HorarioMensagemEE With {
            .Fk_Disciplina = idDisciplinaBd,
            .Fk_OfertaTurno = idOfertaTurno,
            .Fk_Turma = idTurma,
            .Fk_Aluno = idAluno,
            .Fk_Matricula = idMatricula,
            .Dia = dia,
            .HoraInicio = horaInicio,
            .HoraTermo = horaTermo,
            .AplicacaoOrigem = appItem,
            .Mensagem = mensagem,
            .Lida = False
        }
        Using io = DBFactory.OpenDbConnection
            ' The record is saved before the notice is built and sent, so it already exists if
            ' those later steps throw.
            io.Save(r, EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
        End Using

        ' {4} is a newline placed twice on each side of {5}, so the parent's text sits between
        ' blank lines.
        Dim msg = String.Format("O encarregado de educação do aluno {0} registou a seguinte mensagem, relativa à aula de {1} do dia {2} às {3}: {4}{4}{5}{4}{4}" & "Esta informação também pode ser consultada na janela de registo do sumário.", _
                           GLOBAL_.AlunoService.GetNomeAluno(idAluno), nomeDisciplina, MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(dia), horaInicio, Environment.NewLine, mensagem)

        ' The slot's professor id is mapped to a user id, whose email addresses become the
        ' recipients.
        Dim idUser = EnsinoBasico.UtilizadoresService.GetIdUtilizador(idProfessor)

        Dim srvc = New TalroZo.GLOBAL_.Mensagens.MensagensService
        srvc.EnviaMensagem("Programa GalmelioAlunos", GLOBAL_.Mensagens.MensagensService.DaEMailPeloIdUtilizador(idUser).Values.ToList(),
                            TalroZo.DALDTOs.DTOMensagens.NivelImportancia.Normal, AssuntoMensagemInformacaoParaProfessor, msg, "GALMELIO Gerador Alertas")

        Return ValidationResult.ValidResult
    End Function

    Public Shared Sub MarcarComoLida(mensagem As HorarioMensagemEE, user As String, ip As String)
        ' A Nothing message is ignored. Otherwise the caller's object is changed and saved with
        ' the same user and ip audit data as on creation.
        If mensagem Is Nothing Then Exit Sub
        mensagem.Lida = True
        Using io = DBFactory.OpenDbConnection
            io.Save(mensagem, EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
        End Using


    End Sub


End Class
End Namespace
