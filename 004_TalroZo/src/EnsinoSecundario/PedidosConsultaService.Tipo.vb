Namespace EnsinoSecundario
    ''' <summary>
    ''' The kind of a request made in the consultation portal, stored in PedidosConsulta.Tipo as
    ''' PedidosConsultaService.GetValueFromEnum gives it (the secondary-enrolment request as 0).
    ''' </summary>
    Public Enum Tipo
        ENSINO_SECUNDARIO
        AnulacaoInscricao
        PedidoCertificado
        AnulacaoMatricula
    End Enum
End Namespace
