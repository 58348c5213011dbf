' Enums for behaviour records and intervention requests. Every value here is implicit, counting
' from 0.
Imports System.ComponentModel

Namespace CEdu

    'Registos de comportamentos
    Public Enum CEdu_TipoAccaoLog
        ''' <summary>
        ''' Criada is 0 and so the default. Members without a Description show their plain name.
        ''' </summary>
        Criada
        Alterada
        <Description("Submissão")> Submissao
        <Description("Submissão anulada")> SubmissaoAnulada
        Encerramento
        <Description("Encerramento anulado")> EncerramentoAnulado
        <Description("Eliminar")> Eliminar
    End Enum


    Public Enum CEdu_GrauIndisciplina
        Perturbador
        <Description("Muito Perturbador")> MuitoPerturbador
    End Enum

    'Pedidos de Intervenção
    Public Enum CEdu_EncaminhadoPor
        Docente
        <Description("Direção")> Direcao
    End Enum

    Public Enum CEdu_TipoEncaminhamentoDirecao
        ''' <summary>
        ''' A is 0, B is 1 and Outro is 2, so reordering the members changes their integers.
        ''' </summary>
        <Description("A - Encaminhamento para o Centro Educativo")> A
        <Description("B - Conhecimento ao DT para instauração de procedimento disciplinar")> B
        Outro
    End Enum

End Namespace
