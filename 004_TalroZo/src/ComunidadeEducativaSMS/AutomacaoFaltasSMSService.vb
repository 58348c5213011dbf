' Decides, for a lesson summary and its list of absences, whether absence text messages are sent
' automatically, left to a manual button or not sent, in two parallel sets of overloads for two
' absence DTO types. Each DecideEExecutaEnvioSMS first checks summary newness, the class setting
' and that the date is today, then reads the global SMSEnvioAutomaticoFaltasPeloSumario flag. With
' the flag on it calls FiltraEEnvia, which keeps only students under 18 and hands them to a
' sending service. With it off, the caller gets Manual when absences exist, and the
' button-visibility methods can then return True.
Imports TalroZo.DALDTOs
Imports BriteRix.DALDTOs

Namespace ComunidadeEducativaSMS
Public Class AutomacaoFaltasSMSService

    ''' <summary>
    ''' Generic so both FiltraEEnvia overloads share it; idAluno pulls the student id from each
    ''' item. Age is taken at Now and must be strictly below 18, so a 17-year-old is kept and an
    ''' 18-year-old dropped.
    ''' </summary>
    Private Function FiltraMenoresIdade(Of T)(itens As List(Of T), idAluno As Func(Of T, Integer)) As List(Of T)
        Dim UtilSvc As New TalroZo.GLOBAL_.UtilService
        Return itens.Where(
            Function(item)
                Dim idadeAluno As Integer = UtilSvc.CalculaIdade(idAluno(item), Now)
                Return idadeAluno < 18
            End Function
        ).ToList
    End Function

    ''' <summary>
    ''' Example: flag on, active class, existing summary gives False; all three true gives True.
    ''' </summary>
    Public Function DeveMostrarAvisoSMSAutomatico(turmaAtiva As Boolean, sumarioNovo As Boolean) As Boolean
        If Not (ConfigGalmelioAlunos.SingularCases.SMSEnvioAutomaticoFaltasPeloSumario() AndAlso turmaAtiva) Then
            Return False
        End If
        Return sumarioNovo
    End Function

    Public Function FiltraEEnvia(
            pkSumario As Integer,
            lFaltas As List(Of DTOAlunoFaltas),
            fkProfessor As Integer,
            idUtilizador As Integer,
            nomeTipoUtilizador As String,
            ip As String
        ) As List(Of String)
        Dim aFaltasParaEnviar = Me.FiltraMenoresIdade(lFaltas, Function(f) f.FK_Aluno)
        ' Stops before the sending service when every absent student is 18 or older, returning an
        ' empty list of results.
        If aFaltasParaEnviar.Count = 0 Then Return New List(Of String)
        Dim res = New TalroZo.EnsinoBasico.FaltasServiceNovoLayout().EnviarSMSFaltasAlunos(pkSumario, aFaltasParaEnviar, fkProfessor, idUtilizador, nomeTipoUtilizador, ip)
        Return res
    End Function


    Public Function DecideEExecutaEnvioSMS(
            sumarioNovo As Boolean,
            configSMSTurma As Boolean,
            dataEhHoje As Boolean,
            PKSumario As Integer,
            listaFaltas As List(Of DTOAlunoFaltas),
            FKProfessor As Integer,
            idUtilizador As Integer,
            nomeTipoUtilizador As String,
            enderecoIP As String
        ) As SMSTipoEnvio
        ' All three conditions must hold before the flag is even read.
        Dim condicao = sumarioNovo AndAlso configSMSTurma AndAlso dataEhHoje
        If Not condicao Then Return SMSTipoEnvio.Nenhum
        If Not ConfigGalmelioAlunos.SingularCases.SMSEnvioAutomaticoFaltasPeloSumario() Then
            ' Nothing is sent on this path; Manual only tells the caller to offer manual sending.
            ' The count covers the unfiltered list, so adult students count too.
            If listaFaltas.Count > 0 Then
                Return SMSTipoEnvio.Manual
            Else
                Return SMSTipoEnvio.Nenhum
            End If
        End If
        ' The result list is dropped, and Automatico is returned even if filtering left nobody to
        ' message.
        Me.FiltraEEnvia(
            PKSumario,
            listaFaltas,
            FKProfessor,
            idUtilizador,
            nomeTipoUtilizador,
            enderecoIP
        )
        Return SMSTipoEnvio.Automatico
    End Function
    Public Function DeveMostrarBotaoEnvioSMSManual(
        configSMSAtivoTurma As Boolean,
        idSumario As Integer,
        diaFalta As DateTime,
        contaFaltas As Integer
        ) As Boolean
        If ConfigGalmelioAlunos.SingularCases.SMSEnvioAutomaticoFaltasPeloSumario() Then
            Return False
        ElseIf Not configSMSAtivoTurma OrElse idSumario = 0 Then
            Return False
        ElseIf Not diaFalta.Date = Date.Now.Date Then
            Return False
        ElseIf contaFaltas = 0 Then
            Return False
        End If
        Return True
    End Function

    Public Function FiltraEEnvia(
            PKSumario As Integer,
            LFaltas As List(Of BriteRix.DALDTOs.DTOFaltasAlunoParaSumario),
            FKProfessor As Integer,
            idUtilizador As Integer,
            nomeTipoUtilizador As String,
            enderecoIP As String
        ) As List(Of String)
        Dim aFaltasParaEnviar = Me.FiltraMenoresIdade(LFaltas, Function(f) f.FK_Aluno)
        If aFaltasParaEnviar.Count = 0 Then Return New List(Of String)
        Dim res = New TalroZo.Profissional.UtilsFaltasService().EnviarSMSFaltasAlunos(PKSumario, aFaltasParaEnviar, FKProfessor, idUtilizador, nomeTipoUtilizador, enderecoIP)
        Return res
    End Function


    Public Function DecideEExecutaEnvioSMS(
            idSumario As Integer,
            configAtivaSMSTurma As Boolean,
            dataEhHoje As Boolean,
            PKSumario As Integer,
            LFaltas As List(Of BriteRix.DALDTOs.DTOFaltasAlunoParaSumario),
            FKProfessor As Integer,
            idUtilizador As Integer,
            nomeTipoUtilizador As String,
            enderecoIP As String
        ) As SMSTipoEnvio
        ' This overload derives newness from the id instead of receiving it: zero means a summary
        ' not yet saved.
        Dim blNovoSumario = idSumario = 0
        If Not ConfigGalmelioAlunos.SingularCases.SMSEnvioAutomaticoFaltasPeloSumario() Then
            If blNovoSumario AndAlso
                    configAtivaSMSTurma AndAlso
                    dataEhHoje AndAlso
                    LFaltas.Count > 0 Then
                Return SMSTipoEnvio.Manual
            Else
                Return SMSTipoEnvio.Nenhum
            End If
        End If
        ' Same conditions as the Manual branch, except no absence count is required before
        ' sending.
        If blNovoSumario AndAlso configAtivaSMSTurma AndAlso dataEhHoje Then
            Me.FiltraEEnvia(
                PKSumario,
                LFaltas,
                FKProfessor,
                idUtilizador,
                nomeTipoUtilizador,
                enderecoIP
            )
            Return SMSTipoEnvio.Automatico
        End If
        Return SMSTipoEnvio.Nenhum
    End Function

    Public Function DeveMostrarBotaoManual(
            configAtivaSMSTurma As Boolean,
            sumarioExistente As Boolean,
            dataEhHoje As Boolean,
            contagemFaltas As Integer
        ) As Boolean
        If ConfigGalmelioAlunos.SingularCases.SMSEnvioAutomaticoFaltasPeloSumario() Then
            Return False
        End If
        ' The button needs an existing summary, whereas automatic sending above requires a new
        ' one.
        If Not configAtivaSMSTurma OrElse Not sumarioExistente Then Return False
        If Not dataEhHoje Then Return False
        Return contagemFaltas > 0
    End Function

End Class
End Namespace
