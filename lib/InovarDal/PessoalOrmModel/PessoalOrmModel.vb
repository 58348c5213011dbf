Imports ServiceStack.DataAnnotations

Namespace PessoalOrmModel

    ''' <summary>The time slots (start and end) of an absence notice given in hours.</summary>
    Public Class ComunicacaoFaltaManchasHorario
        Inherits OrmBaseWithStatus

        Public Property IdComunicacaoFalta As Integer
        Public Property HoraInicio As String
        Public Property HoraFim As String
    End Class

    ''' <summary>A parish as the SIOE exports name it.</summary>
    Public Class FreguesiasSIOE
        Inherits OrmBaseWithStatus

        Public Property IdFreguesia As Integer
        Public Property Freguesia As String
    End Class

    ''' <summary>A staff member leaving (or joining) in a month, as reported to the SIOE.</summary>
    Public Class SaidaTrabalhadorSIOE
        Inherits OrmBaseWithStatus

        Public Property Ano As Integer
        Public Property Mes As Integer
        Public Property NIF As Integer
        Public Property DataSaida As Date
        Public Property MotivoSaida As Integer
        Public Property SubMotivoSaida As Integer
        Public Property DataEntrada As Date?
        ''' <summary>The SIOE code of the destination school; empty when unknown.</summary>
        Public Property CodigoSIOE As String
        Public Property Designacao As String
    End Class

    ''' <summary>
    ''' The overtime hours of a past month paid again at a later pay month (AnoVencimento/MesVencimento)
    ''' after an index change: hours by kind (1st/2nd hour, day/night, teaching/non-teaching, and the
    ''' R columns for the reduced rate) and the amounts worked out from them.
    ''' </summary>
    Public Class VencHorasExtraRetroativo
        Inherits OrmBaseWithStatus

        Public Property FK_Pessoal As Integer
        Public Property FK_Escola As Integer
        Public Property AnoVencimento As Integer
        Public Property MesVencimento As Integer
        Public Property Ano As Integer
        Public Property Mes As Integer
        Public Property IndiceAtual As Integer
        Public Property Horas1DL As Double
        Public Property Horas1DNL As Double
        Public Property Horas2DL As Double
        Public Property Horas2DNL As Double
        Public Property Horas1NL As Double
        Public Property Horas1NNL As Double
        Public Property Horas2NL As Double
        Public Property Horas2NNL As Double
        Public Property Horas1DLR As Double
        Public Property Horas1DNLR As Double
        Public Property Horas2DLR As Double
        Public Property Horas2DNLR As Double
        Public Property Horas1NLR As Double
        Public Property Horas1NNLR As Double
        Public Property Horas2NLR As Double
        Public Property Horas2NNLR As Double
        Public Property RetroativoDiurnas As Double
        Public Property RetroativoNoturnas As Double
        Public Property RetroativoDiurnasAA As Double
        Public Property RetroativoNoturnasAA As Double
        Public Property ValorRetroativo As Double
    End Class

End Namespace
