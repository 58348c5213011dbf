' Holds the same school, ministry and FSE logo settings as DTOLogotiposRelatorios, but as raw
' Byte() data instead of Image objects, with no letterhead fields. A nine-argument constructor
' sets everything through the properties. A five-argument form chains to it and then adds
' Logotipo_MT and LogotipoEscola_Direita.
Namespace DALDTOs
Public Class DTOLogotiposRelatoriosByte
    Public Property Logotipo_Escola As Byte()
    Public Property Logotipo_ME As Byte()
    Public Property LogotipoEscola_Posicao As String
    Public Property Logotipo_FundoSocialEuropeu As Byte()
    Public Property Logotipo_ME_Posicao As String
    Public Property Logotipo_FundoSocialEuropeu_Posicao As String
    Public Property LogotipoEscolaNaImpressao As Boolean
    Public Property LogotipoMinisterioNaImpressao As Boolean
    Public Property LogotipoFundoSocialEuropeuNaImpressao As Boolean

    Public Sub New(ByVal LogotipoEscola As Byte(), ByVal LogotipoME As Byte(), ByVal LogotipoEscolaPosicao As String, ByVal logoFSE As Byte(),
                   ByVal logoMEPosicao As String, ByVal logoFSEPosicao As String,
                   ByVal logoEscolaNaImpressao As Boolean, ByVal logoMinisterioNaImpressao As Boolean,
                   ByVal logoFundoSocialEuropeuNaImpressao As Boolean)

        ' Assigning through the auto-implemented properties has the same effect as writing their
        ' underscore fields. Each array is stored by reference, so later changes to the caller's
        ' bytes show here.
        Logotipo_Escola = LogotipoEscola
        Logotipo_ME = LogotipoME
        LogotipoEscola_Posicao = LogotipoEscolaPosicao
        Logotipo_FundoSocialEuropeu = logoFSE
        Logotipo_ME_Posicao = logoMEPosicao
        Logotipo_FundoSocialEuropeu_Posicao = logoFSEPosicao
        LogotipoEscolaNaImpressao = logoEscolaNaImpressao
        LogotipoMinisterioNaImpressao = logoMinisterioNaImpressao
        LogotipoFundoSocialEuropeuNaImpressao = logoFundoSocialEuropeuNaImpressao

    End Sub


    ''' <summary>The logo of the ministry of labour, which vocational prints carry.</summary>
    Public Property Logotipo_MT As Byte()
    ''' <summary>True when the school logo goes on the right of the header.</summary>
    Public Property LogotipoEscola_Direita As Boolean

    ''' <summary>Logotipo_FundoSocialEuropeu under the name the vocational prints use.</summary>
    Public Property Logotipo_FSE As Byte()
        Get
            ' Shares storage with Logotipo_FundoSocialEuropeu; there is no separate field behind
            ' Logotipo_FSE.
            Return Logotipo_FundoSocialEuropeu
        End Get
        Set(value As Byte())
            Logotipo_FundoSocialEuropeu = value
        End Set
    End Property

    ''' <summary>The vocational form: school, ministry, labour ministry and FSE logos, all printed.</summary>
    Public Sub New(ByVal LogotipoEscola As Byte(), ByVal LogotipoME As Byte(), ByVal LogotipoMT As Byte(), ByVal logoFSE As Byte(), ByVal EscolaDireita As Boolean)
        ' Positions arrive as empty strings and the three print flags as True. The two extra
        ' properties are set after the chained call, so objects built with the nine-argument
        ' constructor keep Nothing and False for them.
        Me.New(LogotipoEscola, LogotipoME, "", logoFSE, "", "", True, True, True)
        Logotipo_MT = LogotipoMT
        LogotipoEscola_Direita = EscolaDireita
    End Sub

End Class
End Namespace
