' Builds the header details of a class's director: name and email labels, name, email, attendance
' day and attendance time. The teaching type picks one of three sources. Recurrent and
' professional classes read director rows through their own DAL services, and every other type
' goes through the basic-education class and professor services. The result is a new InfoDT filled
' one field at a time, so any field a branch skips stays Nothing.
Imports i9.Services
Imports InovarDal.DataStructs

Namespace Consulta
Public Class DTInfoLoader
    Public Function LoadFromAll(idTurma As Integer, tipo As Enumeracoes.TiposEnsino) As InfoDT
        Dim dadosHeader As New InfoDT
        Dim servico As New RecorrenteService.Services.TurmaService
        Dim util As New TalroZo.GLOBAL_.UtilService

        If tipo = Enumeracoes.TiposEnsino.Recorrente Then
            ' Only Fk_Ano is read here, to pick the labels. Years 1 to 4 give "E. Titular", the
            ' listed set gives "D. Titular" (for example, 6 gives "D. Titular" with "Email D.T."),
            ' and any other value gives "D. Turma".
            Dim TurmaDAL = New GalmelioRecorrenteDAL.DAL.Turma(CObj(idTurma))
            'gravação do labels Email DT e DT
            Select Case TurmaDAL.Fk_Ano
                Case 1, 2, 3, 4
                    dadosHeader.LabelCampoNome = "E. Titular"
                    dadosHeader.LabelCampoEmail = "Email E.T."
                Case 5, 6, 7, 8, 24, 25, 26, 28
                    dadosHeader.LabelCampoNome = "D. Titular"
                    dadosHeader.LabelCampoEmail = "Email D.T."
                Case Else
                    dadosHeader.LabelCampoNome = "D. Turma"
                    dadosHeader.LabelCampoEmail = "Email D.T."
            End Select
            ' Only the first director row is used. With no rows the labels are still set, but
            ' name, day and time stay Nothing, and this branch never sets Email.
            Dim CP As List(Of RecorrenteService.DALDTOs.DTODirectorTurma) = servico.DaDadosDirectorTurma(idTurma)
            If CP.Count > 0 Then
                dadosHeader.Nome = CP.Item(0).Nome
                dadosHeader.DiaAtendimento = CP.Item(0).DiaAtendimentoTexto
                dadosHeader.TempoAtendimento = CP.Item(0).HoraAtendimento
            End If

        ElseIf tipo = Enumeracoes.TiposEnsino.Profissional Then
            Dim TurmaDAL = New BriteRix.DAL.Turma(CObj(idTurma))

            Dim cp = New BriteRix.DAL.TurmaService().DaDadosDirectorTurma(idTurma)
            ' FirstOrDefault yields Nothing on an empty list, which leaves name, day and time
            ' unset. This branch never sets labels or email.
            Dim infoD = cp.FirstOrDefault
            If infoD IsNot Nothing Then
                Dim nomeD = New BriteRix.DAL.ProfessorService().GetNomeProfessor(infoD.PK_Professor)
                dadosHeader.Nome = nomeD
                dadosHeader.DiaAtendimento = infoD.DiaAtendimentoTexto
                dadosHeader.TempoAtendimento = infoD.HoraAtendimento
            End If
        Else
            Dim turmaServ = New TalroZo.EnsinoBasico.TurmaService
            Dim turmaDTO = turmaServ.DaTurma(idTurma)
            Dim profServ = New TalroZo.EnsinoBasico.ProfessorService

            dadosHeader.LabelCampoNome = "D. Turma"
            dadosHeader.LabelCampoEmail = "Email D.T."

            dadosHeader.Nome = profServ.DaNomeReduzidoProfessorOuGera(turmaDTO.FK_DirectorTurma, True)
            dadosHeader.Email = profServ.DaEmailDoProfessor(turmaDTO.FK_DirectorTurma)

            ' A day of zero or less means no day is set, so the text is empty instead of being
            ' looked up.
            If turmaDTO.DiaSemanaAtende_DT > 0 Then
                dadosHeader.DiaAtendimento = util.DaDiaSemanaTexto(turmaDTO.DiaSemanaAtende_DT)
            Else
                dadosHeader.DiaAtendimento = ""
            End If
            ' Start and end are always joined: 10:00 and 11:00 give "10:00 - 11:00".
            dadosHeader.TempoAtendimento = turmaDTO.HoraInicioAtendimentoDT & " - " & turmaDTO.HoraTermoAtendimentoDT
        End If

        Return dadosHeader
    End Function
End Class

''' <summary>
''' Carrier with no defaults, so the loader's skipped fields read as Nothing.
''' </summary>
Public Class InfoDT
    Public Property LabelCampoNome As String
    Public Property Nome As String
    Public Property LabelCampoEmail As String
    Public Property Email As String
    Public Property DiaAtendimento As String
    Public Property TempoAtendimento As String
End Class
End Namespace
