' Reads school-level settings for the regular and professional subsystems and copies them into
' flat config objects for the app. Each also carries SMTP email settings. GetConfigEmail picks
' which of the two to read from the application item, always for school 1, and falls back to an
' empty EmailConfig. The other helpers forward to existing services for the school's email, NIF,
' active school year and teaching mode.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_

Namespace AppServices.GalmelioApp
Public Class GalmelioAppHelper

    Public Shared Function GetEmailEscola() As String
        Return EscolaService.GetEmailEscola(1, MilaLia.Core.Shared.AppItem.EBR)
    End Function


    ''' <summary>
    ''' Two sources are combined: the regular Configuracao row filtered by Fk_Escola, and the school
    ''' configuration listing. Only DTPodeJustificarFaltasTodosPeriodos is taken from the listing.
    ''' </summary>
    Public Shared Function GetConfigsRegular(idEscola As Integer) As GalmelioAppConfigsRegular
        Dim result As New GalmelioAppConfigsRegular()
        result.Emailconfig = New TalroZo.DALDTOs.EmailConfig()

        Dim c As New GalmelioDal.DALENSINOBASICO.Configuracao(GalmelioDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, idEscola)

        Dim configBL As New TalroZo.EnsinoBasico.ConfiguracaoEscola.Escola
        Dim dtoConfig As TalroZo.EnsinoBasico.ConfiguracaoEscola.Escola.DTOConfiguracao = configBL.Listar(idEscola)


        result.NumeroMaximoDiasParaFazerSumarioNaoLetivo = c.NumeroMaximoDiasParaFazerSumarioNaoLetivo
        result.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = c.NumeroMaximoMinutosParaFazerSumarioNaoLetivo

        ' A stored null leaves VeSeAlunoJaTemSumario at the class default.
        If c.VeSeAlunoJaTemSumarioHasValue Then
            result.VeSeAlunoJaTemSumario = c.VeSeAlunoJaTemSumario
        End If

        ' Each SMTP field is copied only when non-null, so missing values keep the EmailConfig
        ' defaults.
        If c.Smtp IsNot Nothing Then result.Emailconfig.SMTP = c.Smtp
        If c.LoginSMTP IsNot Nothing Then result.Emailconfig.LoginSMTP = c.LoginSMTP
        If c.PasswSMTP IsNot Nothing Then result.Emailconfig.PasswSMTP = c.PasswSMTP

        result.DTPodeJustificarFaltasTodosPeriodos = dtoConfig.DTPodeJustificarFaltasTodosPeriodos

        Return result
    End Function

    ''' <summary>
    ''' An empty config with a blank EmailConfig is returned when the professional subsystem is
    ''' absent or no config row exists. Callers cannot tell these cases apart from an unset row.
    ''' </summary>
    Public Shared Function GetConfigsProfissional(idEscola As Integer) As GalmelioAppConfigsProfissional
        Dim result As New GalmelioAppConfigsProfissional()
        result.Emailconfig = New TalroZo.DALDTOs.EmailConfig()

        If Not SubSistema.TemProfissional(False) Then Return result

        Dim c As BriteRix.DAL.Configuracao = GLOBAL_.Profissional.ProfisionalService.GetConfig(idEscola)
        If c Is Nothing Then Return result

        ' A config never saved (IsNew) gets explicit defaults, for example NumPautaTurmaProcesso
        ' True and zero day and minute limits. SMTP settings stay blank.
        If c.IsNew Then
            result.NumPautaTurmaProcesso = True
            result.ConfigTotalFaltasPorAnoLectivo = True
            result.ConfigLimiteMaximoDiasSumarios = 0
            result.ConfigLimiteMaximoMinutosSumarios = 0
            result.ConfigOrdemNAturalModulos = False
            result.EscolaUsaGamaIPS = False
            result.ConfigSumariosDCPodeMexer = False
            result.AnoCurricular123 = False
            result.ConfigTipoMXPortaria235 = 0
            result.ConfigNotificacoesLimiteFaltas = False
        Else
            ' For a saved row, each nullable column is copied only when it has a value. Unset
            ' columns keep the class defaults, not the IsNew defaults above.
            If c.OrdemNaturalModulosHasValue Then
                result.ConfigOrdemNAturalModulos = c.OrdemNaturalModulos
            End If

            If c.NumeroMaximoDiasParaFazerSumarioHasValue Then
                result.ConfigLimiteMaximoDiasSumarios = c.NumeroMaximoDiasParaFazerSumario
            End If

            If c.SumariosPorHoraInicioFimHasValue Then
                result.SumariosPorHoraInicioFim = c.SumariosPorHoraInicioFim
            End If

            If c.DCPodeMexerSumariosHasValue Then
                result.ConfigSumariosDCPodeMexer = c.DCPodeMexerSumarios
            End If

            If c.NumeroMaximoMinutosParaFazerSumarioHasValue Then
                result.ConfigLimiteMaximoMinutosSumarios = c.NumeroMaximoMinutosParaFazerSumario
            End If

            If c.UsarGamaIPsHasValue Then
                result.EscolaUsaGamaIPS = c.UsarGamaIPs
            End If

            If c.AnoCurricular123HasValue Then
                result.AnoCurricular123 = c.AnoCurricular123
            End If

            If c.NumeroNaPautaProcessoHasValue Then
                result.NumPautaTurmaProcesso = c.NumeroNaPautaProcesso
            End If
            result.ConfigTotalFaltasPorAnoLectivo = c.TotalFaltasPorAnoLectivo

            If c.Smtp IsNot Nothing Then result.Emailconfig.SMTP = c.Smtp
            If c.LoginSMTP IsNot Nothing Then result.Emailconfig.LoginSMTP = c.LoginSMTP
            If c.PasswSMTP IsNot Nothing Then result.Emailconfig.PasswSMTP = c.PasswSMTP
            ' The port text is converted with CInt, so a blank value is skipped, but any other
            ' value must be numeric.
            If Not String.IsNullOrWhiteSpace(c.PortaSMTP) Then result.Emailconfig.PortaSMTP = CInt(c.PortaSMTP)
            If c.SMTPEnableSSLHasValue Then result.Emailconfig.EnableSSL = c.SMTPEnableSSL


            If c.TipoMXPortaria235HasValue Then
                ' Stored codes 1, 2 and 3 become 0, 1 and 2. For example, code 2 gives 1. Any
                ' other code leaves the default.
                Select Case c.TipoMXPortaria235
                    Case 1 : result.ConfigTipoMXPortaria235 = 0
                    Case 2 : result.ConfigTipoMXPortaria235 = 1
                    Case 3 : result.ConfigTipoMXPortaria235 = 2
                End Select
            End If

            ' Treated as False when the column is null.
            result.ConfigNotificacoesLimiteFaltas = c.NotificacaoLimiteFaltasHasValue AndAlso c.NotificacaoLimiteFaltas
        End If

        Return result
    End Function


    ''' <summary>
    ''' EBR reads the regular settings and EBP the professional ones, both for school 1. Any other
    ''' app item gets a new, empty EmailConfig.
    ''' </summary>
    Public Shared Function GetConfigEmail(aplicacao As MilaLia.Core.Shared.AppItem) As DALDTOs.EmailConfig
        Dim result As New DALDTOs.EmailConfig()

        If aplicacao = MilaLia.Core.Shared.AppItem.EBR Then
            Dim regularConfigs As GalmelioAppConfigsRegular = GetConfigsRegular(1)
            If regularConfigs Is Nothing Then Return result
            Return regularConfigs.Emailconfig
        ElseIf aplicacao = MilaLia.Core.Shared.AppItem.EBP Then
            Dim profisionalConfigs As GalmelioAppConfigsProfissional = GetConfigsProfissional(1)
            If profisionalConfigs Is Nothing Then Return result
            Return profisionalConfigs.Emailconfig
        End If

        Return result
    End Function

    Public Shared Function GetAnoLetivoAtivo(idEscola As Integer) As Integer
        Return New EnsinoBasico.AnoLectivoService().GetAnoLectivoActivo(idEscola)
    End Function

    Public Shared Function GetModalidadeFromAppItem(app As MilaLia.Core.Shared.AppItem) As ModalidadeDeEnsino
        Return GLOBAL_.UtilService.GetModalidadeFromAppItem(app)
    End Function

    Public Shared Function GetNIFEscola() As String
        Return EscolaService.GetNIFEscola(1, MilaLia.Core.Shared.AppItem.EBR)
    End Function

End Class
End Namespace
