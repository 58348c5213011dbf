''' <summary>
''' Two property-only configuration holders with no logic, each with its own Emailconfig. Every
''' value comes from whoever fills the object, and unset flags and limits keep the defaults False
''' and 0.
''' </summary>
Public Class GalmelioAppConfigsRegular

    Property VeSeAlunoJaTemSumario As Boolean
    Property DTPodeJustificarFaltasTodosPeriodos As Boolean
    Property NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer
    Property NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer
    Property Emailconfig As DALDTOs.EmailConfig
End Class

''' <summary>
''' Apart from Emailconfig, this class shares no property with GalmelioAppConfigsRegular, so the two
''' cannot be used in place of each other.
''' </summary>
Public Class GalmelioAppConfigsProfissional

    Property NumPautaTurmaProcesso As Boolean
    Property ConfigLimiteMaximoDiasSumarios As Integer
    Property ConfigLimiteMaximoMinutosSumarios As Integer
    Property EscolaUsaGamaIPS As Boolean
    Property ConfigOrdemNAturalModulos As Boolean
    Property ConfigSumariosDCPodeMexer As Boolean
    Property ConfigNotificacoesLimiteFaltas As Boolean
    Property ConfigTotalFaltasPorAnoLectivo As Boolean
    Property ConfigTipoMXPortaria235 As Integer
    Property SumariosPorHoraInicioFim As Boolean
    Property AnoCurricular123 As Boolean
    Property Emailconfig As DALDTOs.EmailConfig
End Class
