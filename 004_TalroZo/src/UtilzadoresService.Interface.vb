Partial Public Class UtilzadoresService

#Region "Enumerações"

    ''' <summary>
    ''' An unassigned variable of this type holds 0, which reads as Authorizado.
    ''' </summary>
    Public Enum MensagensExternalAuth
        Authorizado = 0
        NaoAuthorizado = 1
        LoginJaInesistente = 2
        LoginCriadoComSucesso = 3
        PasswordAlteradaComSucesso = 4
        ' LoginIn's two outcomes, valued after the others in the order LoginIn names them.
        LoginEfetuadoComSucesso = 5
        CredenciaisIncorretas = 6
    End Enum

#End Region 'Enumerações

End Class

    Public Enum AdendaEstadoConversa
        ''' <summary> Designa que esta conversa ainda não tem mensagens. </summary>
        SemMensagens = 0
        ''' <summary> Existem Mensagens nesta Conversa, mas não tiveram ainda nenhuma resposta. </summary>
        SemMensagensPorLer = 1
        ''' <summary> Designa que esta conversa já tem todas as respostas necessárias, foi marcada como encerrada, e neste momento não exibe conteúdo. </summary>
        Encerrada = 2
        ''' <summary> Designa que existe uma resposta, já dada, mas ainda por ler. </summary>
        MensagensPorLer = 3
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so an unassigned variable of this type holds 0, which matches none of
    ''' the named kinds.
    ''' </summary>
    Public Enum AtribuirNumeroInternoTipo

        QuartoSextoAnos = 1

        NonoAno = 2

        Secundario = 3

        Profissional = 4

    End Enum
