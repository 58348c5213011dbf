' Gathers the images and print settings for report headers. These are school, ministry and FSE
' logos with a position string and print flag each, plus a letterhead header and footer with their
' own flags. Three constructors chain. The nine-argument one sets the logo fields, sets
' CabecalhoOficio to Nothing and both letterhead flags to False. The thirteen-argument one runs it
' first, then overwrites all four letterhead fields. The five-argument form runs it, then sets
' Logotipo_MT and LogotipoEscola_Direita.
Imports System.Drawing

Namespace DALDTOs
Public Class DTOLogotiposRelatorios

#Region "Properties"
    Public Property Logotipo_Escola As Image
    Public Property Logotipo_ME As Image
    Public Property LogotipoEscola_Posicao As String
    Public Property Logotipo_FundoSocialEuropeu As Image
    Public Property Logotipo_ME_Posicao As String
    Public Property Logotipo_FundoSocialEuropeu_Posicao As String
    Public Property LogotipoEscolaNaImpressao As Boolean
    Public Property LogotipoMinisterioNaImpressao As Boolean
    Public Property LogotipoFundoSocialEuropeuNaImpressao As Boolean
    Public Property CabecalhoOficio As Image
    Public Property RodapeOficio As Image
    Public Property CabecalhoOficioNaImpressao As Boolean
    Public Property RodapeOficioNaImpressao As Boolean

#End Region


#Region "Construtor"
    Public Sub New(ByVal LogotipoEscola As Image, ByVal LogotipoME As Image, ByVal LogotipoEscolaPosicao As String, ByVal logoFSE As Image,
                   ByVal logoMEPosicao As String, ByVal logoFSEPosicao As String,
                   ByVal logoEscolaNaImpressao As Boolean, ByVal logoMinisterioNaImpressao As Boolean, ByVal logoFundoSocialEuropeuNaImpressao As Boolean)

        _Logotipo_Escola = LogotipoEscola
        _Logotipo_ME = LogotipoME
        _LogotipoEscola_Posicao = LogotipoEscolaPosicao
        _Logotipo_FundoSocialEuropeu = logoFSE
        _Logotipo_ME_Posicao = logoMEPosicao
        _Logotipo_FundoSocialEuropeu_Posicao = logoFSEPosicao
        _LogotipoEscolaNaImpressao = logoEscolaNaImpressao
        _LogotipoMinisterioNaImpressao = logoMinisterioNaImpressao
        _LogotipoFundoSocialEuropeuNaImpressao = logoFundoSocialEuropeuNaImpressao

        ' Letterhead values are not parameters here, so both print flags start False; the
        ' thirteen-argument constructor replaces them after this one returns.
        _CabecalhoOficio = Nothing
        _CabecalhoOficioNaImpressao = False
        _RodapeOficio = RodapeOficio
        _RodapeOficioNaImpressao = False


    End Sub

    ''' <summary>
    ''' Me.New must be the first statement, so the nine-argument defaults for the letterhead fields
    ''' are set first and then overwritten below.
    ''' </summary>
    Public Sub New(ByVal LogotipoEscola As Image, ByVal LogotipoME As Image, ByVal LogotipoEscolaPosicao As String, ByVal logoFSE As Image,
                   ByVal logoMEPosicao As String, ByVal logoFSEPosicao As String,
                   ByVal logoEscolaNaImpressao As Boolean, ByVal logoMinisterioNaImpressao As Boolean,
                   ByVal logoFundoSocialEuropeuNaImpressao As Boolean, ByVal CabecalhoOficio As Image, ByVal CabecalhoOficioNaImpressao As Boolean,
                   ByVal RodapeOficio As Image, ByVal RodapeOficioNaImpressao As Boolean)

        Me.New(LogotipoEscola, LogotipoME, LogotipoEscolaPosicao, logoFSE, logoMEPosicao, logoFSEPosicao, logoEscolaNaImpressao, logoMinisterioNaImpressao, logoFundoSocialEuropeuNaImpressao)
        ' Parameters here share the property names and shadow them, so the underscore fields must
        ' be named explicitly. Writing CabecalhoOficio = CabecalhoOficio would only reassign the
        ' parameter.
        _CabecalhoOficio = CabecalhoOficio
        _CabecalhoOficioNaImpressao = CabecalhoOficioNaImpressao
        _RodapeOficio = RodapeOficio
        _RodapeOficioNaImpressao = RodapeOficioNaImpressao

    End Sub

#End Region



    ''' <summary>The logo of the ministry of labour, which vocational prints carry.</summary>
    Public Property Logotipo_MT As Image
    ''' <summary>True when the school logo goes on the right of the header.</summary>
    Public Property LogotipoEscola_Direita As Boolean

    ''' <summary>Logotipo_FundoSocialEuropeu under the name the vocational prints use.</summary>
    Public Property Logotipo_FSE As Image
        Get
            ' No separate field exists behind Logotipo_FSE, so setting either name changes what
            ' both return.
            Return Logotipo_FundoSocialEuropeu
        End Get
        Set(value As Image)
            Logotipo_FundoSocialEuropeu = value
        End Set
    End Property

    ''' <summary>The vocational form: school, ministry, labour ministry and FSE logos, all printed.</summary>
    Public Sub New(ByVal LogotipoEscola As Image, ByVal LogotipoME As Image, ByVal LogotipoMT As Image, ByVal logoFSE As Image, ByVal EscolaDireita As Boolean)
        ' The chained constructor leaves CabecalhoOficio as Nothing and both letterhead flags
        ' False, so this form never prints a letterhead.
        Me.New(LogotipoEscola, LogotipoME, "", logoFSE, "", "", True, True, True)
        ' Only this constructor sets Logotipo_MT and LogotipoEscola_Direita; the other two leave
        ' them at Nothing and False.
        Logotipo_MT = LogotipoMT
        LogotipoEscola_Direita = EscolaDireita
    End Sub

End Class
End Namespace
