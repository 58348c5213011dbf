''' <summary>
''' Holds the layout of one printed certificate sheet as a set of named positions, with a fixed set
''' of class-wide defaults and a per-instance copy that can differ. The shared properties ending in
''' an underscore carry the built-in defaults, and the matching properties without the underscore
''' carry the values of one configuration. The parameterless constructor copies every shared default
''' into the instance and sets IDConfiguracao to 0. The long constructor instead takes every value
''' from the caller. No method reads the positions back or checks them, so any consistency between
''' values rests with whoever builds the object.
''' </summary>
Public Class TabelaCertificadoPrinterPositionHelperFolha1
	''' <summary>
	''' Each field default is built from two Single values, and the second one falls as the list
	''' goes down: NomeDiplomado_ uses 652 and Portaria_ uses 544. Fields on the same second value
	''' differ only in their first value.
	''' </summary>
	Public Shared Property NomeDiplomado_() As FieldPositon = New FieldPositon(132.0F, 652.0F)
	Public Shared Property ConcelhoDiplomado_() As FieldPositon = New FieldPositon(162.0F, 640.0F)
	Public Shared Property DataNascimentoDiplomado_() As FieldPositon = New FieldPositon(460.0F, 640.0F)
	Public Shared Property NumeroCC_() As FieldPositon = New FieldPositon(410.0F, 625.0F)
	Public Shared Property LocalCC_() As FieldPositon = New FieldPositon(238.0F, 606.0F)
	Public Shared Property DataCC_() As FieldPositon = New FieldPositon(70.0F, 592.0F)
	''' <summary>
	''' Escola_ (594) sits just 2 units off DataCC_ (592) in its second value, but far off in its
	''' first value, 278 against 70.
	''' </summary>
	Public Shared Property Escola_() As FieldPositon = New FieldPositon(278.0F, 594.0F)
	Public Shared Property Profissao_() As FieldPositon = New FieldPositon(150.0F, 560.0F)
	''' <summary>
	''' Tipo_, Nivel_ and Portaria_ all use 544 and differ only in their first value (168, 186,
	''' 300), so Tipo and Nivel are just 18 units apart.
	''' </summary>
	Public Shared Property Tipo_() As FieldPositon = New FieldPositon(168.0F, 544.0F)
	Public Shared Property Nivel_() As FieldPositon = New FieldPositon(186.0F, 544.0F)
	Public Shared Property Portaria_() As FieldPositon = New FieldPositon(300.0F, 544.0F)
	''' <summary>
	''' Posicao1_ through Posicao29_ are single numbers that fall steadily from 495 to 110, mostly
	''' in steps of 10 to 16. Keep them in descending order when changing one, or two entries could
	''' land on or past each other.
	''' </summary>
	Public Shared Property Posicao1_() As Single = 495
	Public Shared Property Posicao2_() As Single = 481
	Public Shared Property Posicao3_() As Single = 467
	Public Shared Property Posicao4_() As Single = 455
	Public Shared Property Posicao5_() As Single = 443
	Public Shared Property Posicao6_() As Single = 430
	Public Shared Property Posicao7_() As Single = 418
	Public Shared Property Posicao8_() As Single = 405
	Public Shared Property Posicao9_() As Single = 389
	Public Shared Property Posicao10_() As Single = 374
	''' <summary>
	''' The step from Posicao10_ (374) to Posicao11_ (342) is 32, about twice the usual spacing, and
	''' is the only step that large in the list.
	''' </summary>
	Public Shared Property Posicao11_() As Single = 342
	Public Shared Property Posicao12_() As Single = 328
	Public Shared Property Posicao13_() As Single = 317
	Public Shared Property Posicao14_() As Single = 305
	Public Shared Property Posicao15_() As Single = 293
	Public Shared Property Posicao16_() As Single = 280
	Public Shared Property Posicao17_() As Single = 268
	Public Shared Property Posicao18_() As Single = 254
	Public Shared Property Posicao19_() As Single = 240
	Public Shared Property Posicao20_() As Single = 226
	Public Shared Property Posicao21_() As Single = 212
	Public Shared Property Posicao22_() As Single = 202
	Public Shared Property Posicao23_() As Single = 188
	Public Shared Property Posicao24_() As Single = 176
	Public Shared Property Posicao25_() As Single = 162
	Public Shared Property Posicao26_() As Single = 152
	Public Shared Property Posicao27_() As Single = 138
	Public Shared Property Posicao28_() As Single = 124
	Public Shared Property Posicao29_() As Single = 110

	''' <summary>
	''' These three values are named as X values, unlike Posicao1_ to Posicao29_. They rise from 165
	''' to 440 to 500, so the last two are only 60 apart.
	''' </summary>
	Public Shared Property PosicaoDominioFormacaoX_() As Single = 165
	Public Shared Property PosicaoClassicacaoX_() As Single = 440
	Public Shared Property PosicaoDuracaoX_() As Single = 500

	''' <summary>
	''' Set to 0 by the parameterless constructor, so 0 marks an instance built from the shared
	''' defaults rather than one given an ID by the caller.
	''' </summary>
	Public Property IDConfiguracao() As Integer

	''' <summary>
	''' These instance values start from the shared defaults or from the constructor's arguments.
	''' They stay publicly settable afterwards.
	''' </summary>
	Public Property NomeDiplomado() As FieldPositon
	Public Property ConcelhoDiplomado() As FieldPositon
	Public Property DataNascimentoDiplomado() As FieldPositon
	Public Property NumeroCC() As FieldPositon
	Public Property LocalCC() As FieldPositon
	Public Property DataCC() As FieldPositon
	Public Property Escola() As FieldPositon
	Public Property Profissao() As FieldPositon
	Public Property Tipo() As FieldPositon
	Public Property Nivel() As FieldPositon
	Public Property Portaria() As FieldPositon

	Public Property Posicao1() As Single
	Public Property Posicao2() As Single
	Public Property Posicao3() As Single
	Public Property Posicao4() As Single
	Public Property Posicao5() As Single
	Public Property Posicao6() As Single
	Public Property Posicao7() As Single
	Public Property Posicao8() As Single
	Public Property Posicao9() As Single
	Public Property Posicao10() As Single
	Public Property Posicao11() As Single
	Public Property Posicao12() As Single
	Public Property Posicao13() As Single
	Public Property Posicao14() As Single
	Public Property Posicao15() As Single
	Public Property Posicao16() As Single
	Public Property Posicao17() As Single
	Public Property Posicao18() As Single
	Public Property Posicao19() As Single
	Public Property Posicao20() As Single
	Public Property Posicao21() As Single
	Public Property Posicao22() As Single
	Public Property Posicao23() As Single
	Public Property Posicao24() As Single
	Public Property Posicao25() As Single
	Public Property Posicao26() As Single
	Public Property Posicao27() As Single
	Public Property Posicao28() As Single
	Public Property Posicao29() As Single

	Public Property PosicaoDominioFormacaoX() As Single
	Public Property PosicaoClassicacaoX() As Single
	Public Property PosicaoDuracaoX() As Single


	''' <summary>
	''' Copies each argument straight into its property with no range or null checks. The
	''' assignments run in a different order from the parameters, but no property reads another, so
	''' the order has no effect. Because 32 of the arguments are Single values passed by position,
	''' swapping two of them still compiles and silently moves a line.
	''' </summary>
	Public Sub New(ByVal idConfiguracao As Integer, ByVal nomeDiplomado As FieldPositon, ByVal concelhoDiplomado As FieldPositon, ByVal dataNascimentoDiplomado As FieldPositon, ByVal numeroCC As FieldPositon, ByVal localCC As FieldPositon, ByVal dataCC As FieldPositon, ByVal escola As FieldPositon, ByVal profissao As FieldPositon, ByVal tipo As FieldPositon, ByVal nivel As FieldPositon, ByVal portaria As FieldPositon, ByVal posicao1 As Single, ByVal posicao2 As Single, ByVal posicao3 As Single, ByVal posicao4 As Single, ByVal posicao5 As Single, ByVal posicao6 As Single, ByVal posicao7 As Single, ByVal posicao8 As Single, ByVal posicao9 As Single, ByVal posicao10 As Single, ByVal posicao11 As Single, ByVal posicao12 As Single, ByVal posicao13 As Single, ByVal posicao14 As Single, ByVal posicao15 As Single, ByVal posicao16 As Single, ByVal posicao17 As Single, ByVal posicao18 As Single, ByVal posicao19 As Single, ByVal posicao20 As Single, ByVal posicao21 As Single, ByVal posicao22 As Single, ByVal posicao23 As Single, ByVal posicao24 As Single, ByVal posicao25 As Single, ByVal posicao26 As Single, ByVal posicao27 As Single, ByVal posicao28 As Single, ByVal posicao29 As Single, ByVal posicaoDominioFormacaoX As Single, ByVal posicaoClassicacaoX As Single, ByVal posicaoDuracaoX As Single)
		Me.IDConfiguracao = idConfiguracao
		Me.PosicaoDominioFormacaoX = posicaoDominioFormacaoX
		Me.PosicaoClassicacaoX = posicaoClassicacaoX
		Me.PosicaoDuracaoX = posicaoDuracaoX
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
		Me.NomeDiplomado = nomeDiplomado
		Me.ConcelhoDiplomado = concelhoDiplomado
		Me.DataNascimentoDiplomado = dataNascimentoDiplomado
		Me.NumeroCC = numeroCC
		Me.LocalCC = localCC
		Me.DataCC = dataCC
		Me.Escola = escola
		Me.Profissao = profissao
		Me.Tipo = tipo
		Me.Nivel = nivel
		Me.Portaria = portaria
	End Sub

	''' <summary>
	''' Reads the shared defaults when the object is built. Changing a shared property afterwards
	''' affects only instances created later with this constructor, not ones that already exist.
	''' </summary>
	Public Sub New()
		Me.IDConfiguracao = 0
		Me.PosicaoDominioFormacaoX = PosicaoDominioFormacaoX_
		Me.PosicaoClassicacaoX = PosicaoClassicacaoX_
		Me.PosicaoDuracaoX = PosicaoDuracaoX_
		Me.Posicao1 = Posicao1_
		Me.Posicao2 = Posicao2_
		Me.Posicao3 = Posicao3_
		Me.Posicao4 = Posicao4_
		Me.Posicao5 = Posicao5_
		Me.Posicao6 = Posicao6_
		Me.Posicao7 = Posicao7_
		Me.Posicao8 = Posicao8_
		Me.Posicao9 = Posicao9_
		Me.Posicao10 = Posicao10_
		Me.Posicao11 = Posicao11_
		Me.Posicao12 = Posicao12_
		Me.Posicao13 = Posicao13_
		Me.Posicao14 = Posicao14_
		Me.Posicao15 = Posicao15_
		Me.Posicao16 = Posicao16_
		Me.Posicao17 = Posicao17_
		Me.Posicao18 = Posicao18_
		Me.Posicao19 = Posicao19_
		Me.Posicao20 = Posicao20_
		Me.Posicao21 = Posicao21_
		Me.Posicao22 = Posicao22_
		Me.Posicao23 = Posicao23_
		Me.Posicao24 = Posicao24_
		Me.Posicao25 = Posicao25_
		Me.Posicao26 = Posicao26_
		Me.Posicao27 = Posicao27_
		Me.Posicao28 = Posicao28_
		Me.Posicao29 = Posicao29_
		' If FieldPositon is a class, each of these assignments shares one object with the shared
		' default, so changing that object's members through one reference changes it for the
		' other. If it is a structure, each assignment makes a separate copy.
		Me.NomeDiplomado = NomeDiplomado_
		Me.ConcelhoDiplomado = ConcelhoDiplomado_
		Me.DataNascimentoDiplomado = DataNascimentoDiplomado_
		Me.NumeroCC = NumeroCC_
		Me.LocalCC = LocalCC_
		Me.DataCC = DataCC_
		Me.Escola = Escola_
		Me.Profissao = Profissao_
		Me.Tipo = Tipo_
		Me.Nivel = Nivel_
		Me.Portaria = Portaria_
	End Sub
End Class
