Namespace API.SIGEWeb.Models

    ''' <summary>
    ''' SIGE is 0, so an unset meal type reads as SIGE.
    ''' </summary>
    Public Enum TipoRefeicoes
        SIGE = 0
        SIGA = 1
    End Enum

    Public Enum SegundaViaOrigem
        SIGA = 1 '.. caso venha do SIGA
        InovarConsulta = 2 '.. caso tenha sido o utilizador a solicitar a segunda via
    End Enum

    Public Enum SegundaViaEstado
        PorEmitir = 1
        EmEmissao = 2
        Emitido = 3
        Cancelado = 4
    End Enum

    ''' <summary>
    ''' Selecionar sits at -1000, apart from the real types. The others count on from the last
    ''' explicit value: MBAnual is 2, MBWay 5, PayShop 6, up to SPG_REFERENCE at 10. Value 3 is
    ''' unused, and AutorizacaoConsumo is 100.
    ''' </summary>
    Public Enum TiposCarregamentosMultibanco
        Selecionar = -1000
        MBDinamico = 1
        MBAnual
        CartaoCredito_MeoWallet = 4
        MBWay
        PayShop
        SIBS_MBWAY
        SIBS_Multibanco
        SPG_MBWAY
        SPG_REFERENCE
        AutorizacaoConsumo = 100
    End Enum

End Namespace
