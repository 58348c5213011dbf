' Registers fixed lists of modules for several courses. Each module is one call to
' Actualizacoes_Funcoes2.InsereModuloComMatriz, which receives a group number, a position, two
' empty strings, a number of 36, 27 or 24, a module type of 1 and an item identifier. Each public
' method stands alone and shares no state with the others: it declares its own locals and makes
' its calls in the order written, so a call that throws stops every later call in that method.
' Inside a method the calls form groups that share their first argument, and the second argument
' counts up from 1 to 6 or to 9 within each group. Some groups pass iditem straight through, while
' others pass the value that Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno returns for it,
' and the same iditem values appear in both forms across methods.
Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Electrónica, Automação e Instrumentação  -- (549)
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoElectronicaAutomacaoInstrumentacao()
        ' Makes 30 calls in four groups, all passing iditem unchanged: group 549 with items 4343
        ' to 4348, group 545 with 5010 to 5018, group 544 with 5001 to 5009, and group 548 with
        ' 4337 to 4342.
        Dim factorGrelha As Double = 1
        ' tipoModulo is set to 1 here and never reassigned, so every call in this method gets 1 as
        ' its sixth argument; a different module type for one call would need a new assignment
        ' before that call.
        Dim tipoModulo As Integer = 1
        Dim codigoInterno As String = ""
        ' iditem is one shared variable overwritten before each call, so each call sees only the
        ' value set just above it; moving a call without its assignment would hand it the previous
        ' block's item.
        Dim iditem As Integer = 0

        ' Group 549 takes positions 1 to 6 with 36 as the fifth argument each, so the fifth
        ' arguments of this group add up to 6 times 36 = 216.
        iditem = 4343
        codigoInterno = "27A"
        ' The method does no check before calling, so any handling of a repeated position or item
        ' for group 549 rests entirely with InsereModuloComMatriz; the two empty strings are
        ' passed as they are in every call of the file.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(549, 1, "", "", 36, tipoModulo, iditem)

        iditem = 4344
        codigoInterno = "40"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(549, 2, "", "", 36, tipoModulo, iditem)

        iditem = 4345
        codigoInterno = "60"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(549, 3, "", "", 36, tipoModulo, iditem)

        iditem = 4346
        codigoInterno = "51D"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(549, 4, "", "", 36, tipoModulo, iditem)

        iditem = 4347
        codigoInterno = "70A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(549, 5, "", "", 36, tipoModulo, iditem)

        iditem = 4348
        codigoInterno = "71B"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(549, 6, "", "", 36, tipoModulo, iditem)

        ' Group 545 takes positions 1 to 9 with items 5010 to 5018. Only position 1 gets 27 and
        ' positions 2 to 9 get 24, so the fifth arguments total 27 + 8 times 24 = 219.
        iditem = 5010
        codigoInterno = "FST1"
        ' Position 1 of a nine-item group is the only place in the file where 27 appears as the
        ' fifth argument; all other positions of those groups get 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5011
        codigoInterno = "FST2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5012
        codigoInterno = "FST3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5013
        codigoInterno = "FST4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5014
        codigoInterno = "FST5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5015
        codigoInterno = "FST6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5016
        codigoInterno = "FST7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5017
        codigoInterno = "FST8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5018
        codigoInterno = "FST9"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(545, 9, "", "", 24, tipoModulo, iditem)

        ' Group 544 repeats the 545 layout with items 5001 to 5009: 27 at position 1, 24 after it,
        ' the same total of 219.
        iditem = 5001
        codigoInterno = "FCT1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5002
        codigoInterno = "FCT2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5003
        codigoInterno = "FCT3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5004
        codigoInterno = "FCT4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5005
        codigoInterno = "FCT5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5006
        codigoInterno = "FCT6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5007
        codigoInterno = "FCT7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5008
        codigoInterno = "FCT8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5009
        codigoInterno = "FCT9"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(544, 9, "", "", 24, tipoModulo, iditem)

        ' Area de Projecto

        iditem = 4337
        ' Group 548 uses items 4337 to 4342, each six below the matching item of group 549 (4343 -
        ' 6 = 4337), and keeps 36 per position. Other methods send these six items through
        ' DaIDModuloPeloCodigoInterno, but here they are passed unchanged, so a block copied
        ' between methods must keep the form used by its target.
        codigoInterno = "31A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(548, 1, "", "", 36, tipoModulo, iditem)

        iditem = 4338
        codigoInterno = "41"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(548, 2, "", "", 36, tipoModulo, iditem)

        iditem = 4339
        codigoInterno = "61"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(548, 3, "", "", 36, tipoModulo, iditem)

        iditem = 4340
        codigoInterno = "51C"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(548, 4, "", "", 36, tipoModulo, iditem)

        iditem = 4341
        codigoInterno = "70A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(548, 5, "", "", 36, tipoModulo, iditem)

        iditem = 4342
        codigoInterno = "71A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(548, 6, "", "", 36, tipoModulo, iditem)

    End Sub

    ''' <summary>
    ''' Técnico Energias Renováveis - Sistemas Bioenergia (DGEST, 2013)	-- (924)
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoEnergiasRenovaveisSistemaBioenergia()
        ' Makes 30 calls like the first method, with groups 924, 920, 923 and 919 matching 549,
        ' 545, 548 and 544. The order differs: the 923 group with items 4337 to 4342 runs before
        ' the 919 group instead of last, and its items go through the lookup.
        Dim factorGrelha As Double = 1
        Dim tipoModulo As Integer = 1
        ' Locals are declared anew in this method, so nothing set by the previous method carries
        ' over; tipoModulo is 1 again for every call.
        Dim codigoInterno As String = ""
        Dim iditem As Integer = 0

        ' Group 924 receives the same six items 4343 to 4348 at 36 each as group 549, passed
        ' unchanged.
        iditem = 4343
        codigoInterno = "27A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(924, 1, "", "", 36, tipoModulo, iditem)

        iditem = 4344
        codigoInterno = "40"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(924, 2, "", "", 36, tipoModulo, iditem)

        iditem = 4345
        codigoInterno = "60"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(924, 3, "", "", 36, tipoModulo, iditem)

        iditem = 4346
        codigoInterno = "51D"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(924, 4, "", "", 36, tipoModulo, iditem)

        iditem = 4347
        codigoInterno = "70A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(924, 5, "", "", 36, tipoModulo, iditem)

        iditem = 4348
        codigoInterno = "71B"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(924, 6, "", "", 36, tipoModulo, iditem)

        ' Group 920 mirrors group 545: items 5010 to 5018, 27 at position 1 and 24 at positions 2
        ' to 9.
        iditem = 5010
        codigoInterno = "FST1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5011
        codigoInterno = "FST2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5012
        codigoInterno = "FST3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5013
        codigoInterno = "FST4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5014
        codigoInterno = "FST5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5015
        codigoInterno = "FST6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5016
        codigoInterno = "FST7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5017
        codigoInterno = "FST8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5018
        codigoInterno = "FST9"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(920, 9, "", "", 24, tipoModulo, iditem)

        ' From here until the 919 group, the last argument is the value
        ' DaIDModuloPeloCodigoInterno returns for iditem, not iditem itself. Position 1 therefore
        ' receives whatever that function gives for 4337, and the lookup runs once per call, six
        ' times in this group, each time before the insert.
        iditem = 4337
        codigoInterno = "31A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(923, 1, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4338
        codigoInterno = "41"
        ' Position 2 follows the same rule: the call gets the lookup result for 4338, with 36 as
        ' the fifth argument.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(923, 2, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4339
        codigoInterno = "61"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(923, 3, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4340
        codigoInterno = "51C"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(923, 4, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4341
        codigoInterno = "70A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(923, 5, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4342
        codigoInterno = "71A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(923, 6, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        ' Group 919 goes back to passing iditem unchanged, with items 5001 to 5009 and the
        ' 27-then-24 pattern.
        iditem = 5001
        codigoInterno = "FCT1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5002
        codigoInterno = "FCT2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5003
        codigoInterno = "FCT3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5004
        codigoInterno = "FCT4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5005
        codigoInterno = "FCT5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5006
        codigoInterno = "FCT6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5007
        codigoInterno = "FCT7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5008
        codigoInterno = "FCT8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5009
        codigoInterno = "FCT9"
        ' Last call of the method; 6 + 9 + 6 + 9 gives 30 calls, the same count as the first
        ' method.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(919, 9, "", "", 24, tipoModulo, iditem)

    End Sub

    ''' <summary>
    ''' Técnico Energias Renováveis - Sistemas Eólicos (DGEST, 2013)	-- (905)
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoEnergiasRenovaveisSistemaEolico()
        ' Same layout and order as the Bioenergia method, with groups 905, 901, 904 and 900 in
        ' place of 924, 920, 923 and 919. Items, positions, fifth arguments and the use of the
        ' lookup match call for call.
        Dim factorGrelha As Double = 1
        Dim tipoModulo As Integer = 1
        Dim codigoInterno As String = ""
        Dim iditem As Integer = 0

        ' Group 905 takes items 4343 to 4348 unchanged, six positions at 36 each.
        iditem = 4343
        codigoInterno = "27A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(905, 1, "", "", 36, tipoModulo, iditem)

        iditem = 4344
        codigoInterno = "40"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(905, 2, "", "", 36, tipoModulo, iditem)

        iditem = 4345
        codigoInterno = "60"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(905, 3, "", "", 36, tipoModulo, iditem)

        iditem = 4346
        codigoInterno = "51D"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(905, 4, "", "", 36, tipoModulo, iditem)

        iditem = 4347
        codigoInterno = "70A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(905, 5, "", "", 36, tipoModulo, iditem)

        iditem = 4348
        codigoInterno = "71B"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(905, 6, "", "", 36, tipoModulo, iditem)

        ' Group 901 takes items 5010 to 5018 unchanged, position 1 with 27 and the rest with 24.
        iditem = 5010
        codigoInterno = "FST1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5011
        codigoInterno = "FST2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5012
        codigoInterno = "FST3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5013
        codigoInterno = "FST4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5014
        codigoInterno = "FST5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5015
        codigoInterno = "FST6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5016
        codigoInterno = "FST7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5017
        codigoInterno = "FST8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5018
        codigoInterno = "FST9"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(901, 9, "", "", 24, tipoModulo, iditem)

        ' Group 904 resolves each of 4337 to 4342 through DaIDModuloPeloCodigoInterno before the
        ' call, as group 923 does.
        iditem = 4337
        codigoInterno = "31A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(904, 1, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4338
        codigoInterno = "41"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(904, 2, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4339
        codigoInterno = "61"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(904, 3, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4340
        codigoInterno = "51C"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(904, 4, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4341
        codigoInterno = "70A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(904, 5, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4342
        codigoInterno = "71A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(904, 6, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        ' Group 900 passes 5001 to 5009 as they are, closing the method after 30 calls.
        iditem = 5001
        codigoInterno = "FCT1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5002
        codigoInterno = "FCT2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5003
        codigoInterno = "FCT3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5004
        codigoInterno = "FCT4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5005
        codigoInterno = "FCT5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5006
        codigoInterno = "FCT6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5007
        codigoInterno = "FCT7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5008
        codigoInterno = "FCT8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5009
        codigoInterno = "FCT9"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(900, 9, "", "", 24, tipoModulo, iditem)

    End Sub

    ''' <summary>
    ''' Técnico Energias Renováveis - Sistemas Solares (DGEST, 2013)	-- (885)
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoEnergiasRenovaveisSistemaSolares()
        ' Makes 15 calls in two groups. Group 885 gets the six items 4337 to 4342 resolved through
        ' DaIDModuloPeloCodigoInterno at 36 each, then group 881 gets items 5001 to 5009
        ' unchanged; no group here uses items 4343 to 4348 or 5010 to 5018.
        Dim factorGrelha As Double = 1
        Dim tipoModulo As Integer = 1
        Dim codigoInterno As String = ""
        Dim iditem As Integer = 0

        ' Positions follow item order, so position n receives the lookup result for 4336 + n: 4337
        ' at position 1 up to 4342 at position 6.
        iditem = 4337
        codigoInterno = "31A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(885, 1, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4338
        codigoInterno = "41"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(885, 2, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4339
        codigoInterno = "61"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(885, 3, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4340
        codigoInterno = "51C"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(885, 4, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4341
        codigoInterno = "70A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(885, 5, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4342
        codigoInterno = "71A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(885, 6, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        ' Group 881 has 27 at position 1 and 24 at positions 2 to 9, so its fifth arguments sum to
        ' 219.
        iditem = 5001
        codigoInterno = "FCT1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5002
        codigoInterno = "FCT2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5003
        codigoInterno = "FCT3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5004
        codigoInterno = "FCT4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5005
        codigoInterno = "FCT5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5006
        codigoInterno = "FCT6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5007
        codigoInterno = "FCT7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5008
        codigoInterno = "FCT8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5009
        codigoInterno = "FCT9"
        ' Final call of the method; 6 + 9 = 15 calls in all.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(881, 9, "", "", 24, tipoModulo, iditem)

    End Sub

    ''' <summary>
    ''' Técnico Produção Metalomecânica (EFA-NS-T3) - Projecção e Maquinaria (ML - 2014)	-- (1613)
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoProducaoMetalomecanicaProjeccaoMaquinaria()
        ' Makes 18 calls. Group 1613 receives items 5010 to 5018, each resolved through
        ' DaIDModuloPeloCodigoInterno, then group 1612 receives items 5001 to 5009 unchanged. This
        ' is the only method in the file where the 5010 to 5018 items go through the lookup.
        Dim factorGrelha As Double = 1
        Dim tipoModulo As Integer = 1
        Dim codigoInterno As String = ""
        Dim iditem As Integer = 0

        ' Position 1 gets 27 and the lookup result for 5010; for n from 2 to 9, position n gets 24
        ' and the lookup result for 5009 + n, ending with 5018 at position 9.
        iditem = 5010
        codigoInterno = "FST1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 1, "", "", 27, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 5011
        codigoInterno = "FST2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 2, "", "", 24, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 5012
        codigoInterno = "FST3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 3, "", "", 24, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 5013
        codigoInterno = "FST4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 4, "", "", 24, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 5014
        codigoInterno = "FST5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 5, "", "", 24, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 5015
        codigoInterno = "FST6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 6, "", "", 24, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 5016
        codigoInterno = "FST7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 7, "", "", 24, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 5017
        codigoInterno = "FST8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 8, "", "", 24, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 5018
        codigoInterno = "FST9"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1613, 9, "", "", 24, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        ' From group 1612 on, iditem goes to the call as is, so the two groups of this method get
        ' their items in different forms even though both keep the 27-then-24 pattern.
        iditem = 5001
        codigoInterno = "FCT1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5002
        codigoInterno = "FCT2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5003
        codigoInterno = "FCT3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5004
        codigoInterno = "FCT4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5005
        codigoInterno = "FCT5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5006
        codigoInterno = "FCT6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5007
        codigoInterno = "FCT7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5008
        codigoInterno = "FCT8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5009
        codigoInterno = "FCT9"
        ' Closing call: 9 + 9 = 18 calls, and the fifth arguments of both groups total 219 + 219 =
        ' 438.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1612, 9, "", "", 24, tipoModulo, iditem)

    End Sub

    ''' <summary>
    ''' Técnico Processo e Controlo de Qualidade Alimentar	-- (2242)
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoProcesControloQualidadeAlimentar()
        ' Same 15-call layout as the Sistemas Solares method, with group 2242 in place of 885 and
        ' 2238 in place of 881. The six items 4337 to 4342 go through DaIDModuloPeloCodigoInterno
        ' at 36 each, then 5001 to 5009 are passed unchanged.
        Dim factorGrelha As Double = 1
        Dim tipoModulo As Integer = 1
        Dim codigoInterno As String = ""
        Dim iditem As Integer = 0

        ' Each of these six calls runs the lookup before inserting; position 4, for example,
        ' receives what DaIDModuloPeloCodigoInterno returns for 4340.
        iditem = 4337
        codigoInterno = "31A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2242, 1, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4338
        codigoInterno = "41"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2242, 2, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4339
        codigoInterno = "61"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2242, 3, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4340
        codigoInterno = "51C"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2242, 4, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4341
        codigoInterno = "70A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2242, 5, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        iditem = 4342
        codigoInterno = "71A"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2242, 6, "", "", 36, tipoModulo, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(iditem))

        ' Group 2238 closes the file with nine calls passing iditem directly, 27 at position 1 and
        ' 24 after it.
        iditem = 5001
        codigoInterno = "FCT1"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 1, "", "", 27, tipoModulo, iditem)

        iditem = 5002
        codigoInterno = "FCT2"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 2, "", "", 24, tipoModulo, iditem)

        iditem = 5003
        codigoInterno = "FCT3"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 3, "", "", 24, tipoModulo, iditem)

        iditem = 5004
        codigoInterno = "FCT4"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 4, "", "", 24, tipoModulo, iditem)

        iditem = 5005
        codigoInterno = "FCT5"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 5, "", "", 24, tipoModulo, iditem)

        iditem = 5006
        codigoInterno = "FCT6"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 6, "", "", 24, tipoModulo, iditem)

        iditem = 5007
        codigoInterno = "FCT7"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 7, "", "", 24, tipoModulo, iditem)

        iditem = 5008
        codigoInterno = "FCT8"
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 8, "", "", 24, tipoModulo, iditem)

        iditem = 5009
        codigoInterno = "FCT9"
        ' Last call of the method: position 9 passes 5009 with 24, making 6 + 9 = 15 calls for
        ' this method.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2238, 9, "", "", 24, tipoModulo, iditem)

    End Sub

End Class
