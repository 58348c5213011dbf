' Log kinds are valued 1 to 2 and absence kinds 1 to 6. Neither enum defines 0, so an
' uninitialised field matches no member.
Imports System.ComponentModel

Namespace DTOConsultas
    Public Enum TipoLog
        <Description("Entrada")> Entrada = 1
        <Description("Saída")> Saida = 2
    End Enum
    Public Enum TipoFalta
        Injustificada = 1
        Material = 2
        Disciplinar = 3
        Justificada = 4
        Pontualidade = 5
        <Description("Trabalho para casa")> TPC = 6
    End Enum
End Namespace
