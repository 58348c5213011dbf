' Holds one set of placement values for the second certificate sheet, either taken from explicit
' arguments or filled from class-wide defaults. Each instance carries an integer configuration id,
' thirty-eight numbered Single positions, three X-suffixed Single values and nine FieldPositon
' values. The Shared properties ending in an underscore hold the defaults. The parameterless
' constructor copies them into the instance properties when it runs, so reassigning a Shared
' default reaches only instances built afterwards. The full constructor stores every argument as
' given, with no checks or range limits.
Imports InovarDal


''' <summary>
''' Every instance property is an auto-property with a public setter, so callers can change any
''' single value after construction without building a new object.
''' </summary>
Public Class TabelaCertificadoPrinterPositionHelperFolha2
    ''' <summary>
    ''' Only the full constructor sets this; the parameterless constructor leaves it at the Integer
    ''' default, so a default-built instance reports 0 here.
    ''' </summary>
    Public Property IDConfiguracao As Integer
    ''' <summary>
    ''' Each numbered position is tied to others by its index: Posicao1 pairs with Shared Posicao1_
    ''' and with constructor argument posicao1, and so on through Posicao38. Adding a position means
    ''' adding the property, its Shared default and an assignment in both constructors.
    ''' </summary>
    Public Property Posicao1 As Single
    Public Property Posicao2 As Single
    Public Property Posicao3 As Single

    Public Property Posicao4 As Single
    Public Property Posicao5 As Single
    Public Property Posicao6 As Single
    Public Property Posicao7 As Single
    Public Property Posicao8 As Single
    Public Property Posicao9 As Single
    Public Property Posicao10 As Single
    Public Property Posicao11 As Single
    Public Property Posicao12 As Single
    Public Property Posicao13 As Single
    Public Property Posicao14 As Single
    Public Property Posicao15 As Single
    Public Property Posicao16 As Single
    Public Property Posicao17 As Single
    Public Property Posicao18 As Single
    Public Property Posicao19 As Single
    Public Property Posicao20 As Single
    Public Property Posicao21 As Single
    Public Property Posicao22 As Single
    Public Property Posicao23 As Single
    Public Property Posicao24 As Single
    Public Property Posicao25 As Single
    Public Property Posicao26 As Single
    Public Property Posicao27 As Single
    Public Property Posicao28 As Single
    Public Property Posicao29 As Single
    Public Property Posicao30 As Single
    Public Property Posicao31 As Single
    Public Property Posicao32 As Single
    Public Property Posicao33 As Single
    Public Property Posicao34 As Single
    Public Property Posicao35 As Single
    Public Property Posicao36 As Single
    Public Property Posicao37 As Single
    Public Property Posicao38 As Single
    Public Property PosicaoDominioFormacaoX As Single
    Public Property PosicaoClassicacaoX As Single

    Public Property PosicaoDuracaoX As Single

    ''' <summary>
    ''' These are nine composite positions, each default built from two numbers. The order in which
    ''' they are declared here is not the constructor's parameter order, where NivelQualificacao
    ''' comes right after MediaFinal.
    ''' </summary>
    Public Property DataPAF As FieldPositon
    Public Property NotaPAF As FieldPositon

    Public Property DataConclusao As FieldPositon

    Public Property MediaFinal As FieldPositon

    Public Property LocalCertificado As FieldPositon
    Public Property DiaDataCertificado As FieldPositon
    Public Property MesDataCertificado As FieldPositon
    Public Property AnoDataCertificado As FieldPositon

    Public Property NivelQualificacao As FieldPositon

    ''' <summary>
    ''' The numbered defaults fall from 775 to 420 across Posicao1_ to Posicao36_. The first steps
    ''' are uneven (13, 10, 11, 10, 11); after that the step is a steady 10. For example, Posicao6_
    ''' at 720 minus 30 steps of 10 gives Posicao36_ at 420.
    ''' </summary>
    Public Shared Property Posicao1_ As Single = 775.0F
    Public Shared Property Posicao2_ As Single = 762.0F
    Public Shared Property Posicao3_ As Single = 752.0F
    Public Shared Property Posicao4_ As Single = 741.0F
    Public Shared Property Posicao5_ As Single = 731.0F
    Public Shared Property Posicao6_ As Single = 720.0F
    Public Shared Property Posicao7_ As Single = 710.0F
    Public Shared Property Posicao8_ As Single = 700.0F
    Public Shared Property Posicao9_ As Single = 690.0F
    Public Shared Property Posicao10_ As Single = 680.0F
    Public Shared Property Posicao11_ As Single = 670.0F
    Public Shared Property Posicao12_ As Single = 660.0F
    Public Shared Property Posicao13_ As Single = 650.0F
    Public Shared Property Posicao14_ As Single = 640.0F
    Public Shared Property Posicao15_ As Single = 630.0F
    Public Shared Property Posicao16_ As Single = 620.0F
    Public Shared Property Posicao17_ As Single = 610.0F
    Public Shared Property Posicao18_ As Single = 600.0F
    Public Shared Property Posicao19_ As Single = 590.0F
    Public Shared Property Posicao20_ As Single = 580.0F
    Public Shared Property Posicao21_ As Single = 570.0F
    Public Shared Property Posicao22_ As Single = 560.0F
    Public Shared Property Posicao23_ As Single = 550.0F
    Public Shared Property Posicao24_ As Single = 540.0F
    Public Shared Property Posicao25_ As Single = 530.0F
    Public Shared Property Posicao26_ As Single = 520.0F
    Public Shared Property Posicao27_ As Single = 510.0F
    Public Shared Property Posicao28_ As Single = 500.0F
    Public Shared Property Posicao29_ As Single = 490.0F
    Public Shared Property Posicao30_ As Single = 480.0F
    Public Shared Property Posicao31_ As Single = 470.0F
    Public Shared Property Posicao32_ As Single = 460.0F
    Public Shared Property Posicao33_ As Single = 450.0F
    Public Shared Property Posicao34_ As Single = 440.0F
    Public Shared Property Posicao35_ As Single = 430.0F
    Public Shared Property Posicao36_ As Single = 420.0F
    ''' <summary>
    ''' The sequence breaks here. Posicao37_ is 330, which is 90 below Posicao36_ rather than the
    ''' usual 10. Posicao38_ then resumes the 10 step at 320.
    ''' </summary>
    Public Shared Property Posicao37_ As Single = 330.0F
    Public Shared Property Posicao38_ As Single = 320.0F
    ''' <summary>
    ''' The three X-suffixed defaults are separate from the numbered sequence and are declared in
    ''' ascending order: 165, 440, 500.
    ''' </summary>
    Public Shared Property PosicaoDominioFormacaoX_ As Single = 165.0F
    Public Shared Property PosicaoClassicacaoX_ As Single = 440F
    Public Shared Property PosicaoDuracaoX_ As Single = 500F
    ''' <summary>
    ''' Each FieldPositon default is created once, with the class's shared state. The parameterless
    ''' constructor assigns these same Shared values instead of building new ones. If FieldPositon
    ''' is a class, every default-built instance therefore shares one object per field.
    ''' </summary>
    Public Shared Property DataPAF_ As FieldPositon = New FieldPositon(258, 240)
    Public Shared Property NotaPAF_ As FieldPositon = New FieldPositon(80, 224)

    Public Shared Property DataConclusao_ As FieldPositon = New FieldPositon(460, 210)

    Public Shared Property MediaFinal_ As FieldPositon = New FieldPositon(350, 200)
    ''' <summary>
    ''' LocalCertificado_ and the three date-part defaults below all use 162 as their second
    ''' argument. Only their first arguments differ, rising 130, 265, 300, 445, so the four form one
    ''' row ordered by the first number.
    ''' </summary>
    Public Shared Property LocalCertificado_ As FieldPositon = New FieldPositon(130, 162)
    Public Shared Property DiaDataCertificado_ As FieldPositon = New FieldPositon(265, 162)
    Public Shared Property MesDataCertificado_ As FieldPositon = New FieldPositon(300, 162)
    Public Shared Property AnoDataCertificado_ As FieldPositon = New FieldPositon(445, 162)
    ''' <summary>
    ''' NivelQualificacao_ uses 180 as its second argument, which sits between MediaFinal_ at 200
    ''' and the 162 row. The other second arguments fall 240, 224, 210, 200 from DataPAF_ to
    ''' MediaFinal_.
    ''' </summary>
    Public Shared Property NivelQualificacao_ As FieldPositon = New FieldPositon(220, 180)

    ''' <summary>
    ''' Parameters run in this order: the id, nine FieldPositon values, thirty-eight numbered
    ''' Singles, then the three X Singles. Among the FieldPositon values, nivelQualificacao is
    ''' fifth, between mediaFinal and localCertificado, unlike the property declarations. Same-typed
    ''' arguments are matched only by position unless names are used, so a misordered call compiles
    ''' and quietly stores values in the wrong fields.
    ''' </summary>
    Public Sub New(idConfiguracao As Integer, dataPAF As FieldPositon, notaPAF As FieldPositon, dataConclusao As FieldPositon, mediaFinal As FieldPositon, nivelQualificacao As FieldPositon, localCertificado As FieldPositon, diaCetificados As FieldPositon, mesCertificado As FieldPositon, anoCertificado As FieldPositon, posicao1 As Single, posicao2 As Single, posicao3 As Single, posicao4 As Single, posicao5 As Single, posicao6 As Single, posicao7 As Single, posicao8 As Single, posicao9 As Single, posicao10 As Single, posicao11 As Single, posicao12 As Single, posicao13 As Single, posicao14 As Single, posicao15 As Single, posicao16 As Single, posicao17 As Single, posicao18 As Single, posicao19 As Single, posicao20 As Single, posicao21 As Single, posicao22 As Single, posicao23 As Single, posicao24 As Single, posicao25 As Single, posicao26 As Single, posicao27 As Single, posicao28 As Single, posicao29 As Single, posicao30 As Single, posicao31 As Single, posicao32 As Single, posicao33 As Single, posicao34 As Single, posicao35 As Single, posicao36 As Single, posicao37 As Single, posicao38 As Single, posicaoDominioFormacaoX As Single, posicaoClassicacaoX As Single, posicaoDuracaoX As Single)
        Me.Posicao1 = posicao1
        Me.Posicao2 = posicao2
        Me.Posicao3 = posicao3
        Me.Posicao4 = posicao4
        Me.Posicao5 = posicao5
        Me.Posicao6 = posicao6
        Me.Posicao7 = posicao7
        Me.Posicao8 = posicao8
        Me.Posicao9 = posicao9
        Me.Posicao10 = posicao10
        Me.Posicao11 = posicao11
        Me.Posicao12 = posicao12
        Me.Posicao13 = posicao13
        Me.Posicao14 = posicao14
        Me.Posicao15 = posicao15
        Me.Posicao16 = posicao16
        Me.Posicao17 = posicao17
        Me.Posicao18 = posicao18
        Me.Posicao19 = posicao19
        Me.Posicao20 = posicao20
        Me.Posicao21 = posicao21
        Me.Posicao22 = posicao22
        Me.Posicao23 = posicao23
        Me.Posicao24 = posicao24
        Me.Posicao25 = posicao25
        Me.Posicao26 = posicao26
        Me.Posicao27 = posicao27
        Me.Posicao28 = posicao28
        Me.Posicao29 = posicao29
        Me.Posicao30 = posicao30
        Me.Posicao31 = posicao31
        Me.Posicao32 = posicao32
        Me.Posicao33 = posicao33
        Me.Posicao34 = posicao34
        Me.Posicao35 = posicao35
        Me.Posicao36 = posicao36
        Me.Posicao37 = posicao37
        Me.Posicao38 = posicao38
        Me.DataPAF = dataPAF
        Me.NotaPAF = notaPAF
        Me.DataConclusao = dataConclusao
        Me.MediaFinal = mediaFinal
        Me.LocalCertificado = localCertificado
        ' The parameter is spelled diaCetificados but feeds DiaDataCertificado, so callers passing
        ' arguments by name must use that spelling.
        Me.DiaDataCertificado = diaCetificados
        Me.MesDataCertificado = mesCertificado
        Me.AnoDataCertificado = anoCertificado
        Me.NivelQualificacao = nivelQualificacao
        Me.PosicaoDominioFormacaoX = posicaoDominioFormacaoX
        Me.PosicaoDuracaoX = posicaoDuracaoX
        Me.PosicaoClassicacaoX = posicaoClassicacaoX
        ' IDConfiguracao is assigned last. No assignment in this constructor reads another
        ' property, so reordering these lines changes nothing.
        Me.IDConfiguracao = idConfiguracao


    End Sub


    ''' <summary>
    ''' Fills every instance property except IDConfiguracao from its matching Shared default. The
    ''' Shared values are read when this constructor runs, not when the class is loaded.
    ''' </summary>
    Public Sub New()
        Me.Posicao1 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao1_
        Me.Posicao2 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao2_
        Me.Posicao3 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao3_

        Me.Posicao4 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao4_
        Me.Posicao5 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao5_
        Me.Posicao6 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao6_
        Me.Posicao7 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao7_
        Me.Posicao8 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao8_
        Me.Posicao9 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao9_
        Me.Posicao10 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao10_
        Me.Posicao11 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao11_
        Me.Posicao12 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao12_
        Me.Posicao13 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao13_
        Me.Posicao14 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao14_
        Me.Posicao15 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao15_
        Me.Posicao16 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao16_
        Me.Posicao17 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao17_
        Me.Posicao18 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao18_
        Me.Posicao19 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao19_
        Me.Posicao20 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao20_
        Me.Posicao21 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao21_
        Me.Posicao22 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao22_
        Me.Posicao23 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao23_
        Me.Posicao24 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao24_
        Me.Posicao25 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao25_
        Me.Posicao26 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao26_
        Me.Posicao27 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao27_
        Me.Posicao28 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao28_
        Me.Posicao29 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao29_
        Me.Posicao30 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao30_
        Me.Posicao31 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao31_
        Me.Posicao32 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao32_
        Me.Posicao33 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao33_
        Me.Posicao34 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao34_
        Me.Posicao35 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao35_
        Me.Posicao36 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao36_
        Me.Posicao37 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao37_
        Me.Posicao38 = TabelaCertificadoPrinterPositionHelperFolha2.Posicao38_
        ' DataPAF through NivelQualificacao receive the Shared FieldPositon defaults themselves,
        ' not new objects built from their numbers.
        Me.DataPAF = TabelaCertificadoPrinterPositionHelperFolha2.DataPAF_
        Me.NotaPAF = TabelaCertificadoPrinterPositionHelperFolha2.NotaPAF_

        Me.DataConclusao = TabelaCertificadoPrinterPositionHelperFolha2.DataConclusao_

        Me.MediaFinal = TabelaCertificadoPrinterPositionHelperFolha2.MediaFinal_

        Me.LocalCertificado = TabelaCertificadoPrinterPositionHelperFolha2.LocalCertificado_
        Me.DiaDataCertificado = TabelaCertificadoPrinterPositionHelperFolha2.DiaDataCertificado_
        Me.MesDataCertificado = TabelaCertificadoPrinterPositionHelperFolha2.MesDataCertificado_
        Me.AnoDataCertificado = TabelaCertificadoPrinterPositionHelperFolha2.AnoDataCertificado_
        Me.PosicaoDominioFormacaoX = TabelaCertificadoPrinterPositionHelperFolha2.PosicaoDominioFormacaoX_
        Me.PosicaoDuracaoX = TabelaCertificadoPrinterPositionHelperFolha2.PosicaoDuracaoX_
        Me.PosicaoClassicacaoX = TabelaCertificadoPrinterPositionHelperFolha2.PosicaoClassicacaoX_
        ' NivelQualificacao is assigned last here but is fifth in the full constructor. Whatever
        ' the order, every FieldPositon property must be set in both constructors, or it stays at
        ' its type's default.
        Me.NivelQualificacao = TabelaCertificadoPrinterPositionHelperFolha2.NivelQualificacao_
    End Sub

End Class
