' Attaches fixed lists of modules to specific course ids, with one shared Sub per course and every
' row going through Actualizacoes_Funcoes2. Each row first turns an internal module code into a
' module id with DaIDModuloPeloCodigoInterno, then passes that id to InsereModuloComMatriz
' together with a course id, an ordinal, two empty strings, a numeric value and the constant 1.
' Every Sub fills a pair of course ids that differ by one. The higher id gets codes 5010 to 5018
' and the lower id gets 5001 to 5009, each at ordinals 1 to 9. Nothing here links one Sub to
' another or fixes an order between them.
Imports SubSonic

Imports MilaLia.Core.Ext
Imports ServiceStack.Text

Imports MilaLia.Core
Imports BriteRix.EF


Partial Public Class Actualizacoes_Funcoes


#Region "Correcções de dados"

    ''' <summary>
    ''' Fills course ids 278 and 277. Visual Basic evaluates the arguments before making the call,
    ''' so each module id lookup runs before the insert that uses it. There is no Try block in this
    ''' Sub. If any lookup or insert throws, the exception leaves the Sub and the remaining rows are
    ''' skipped, and this code does nothing to undo the rows that already ran.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDeGestao()
        ' Ordinal 1 is the only row in a nine-row block that passes 27 as the fifth argument;
        ' ordinals 2 to 9 pass 24. In this block the internal code is 5009 plus the ordinal, so
        ' ordinal 1 maps to 5010.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Worked example of the block's pattern: ordinal 5 gives 5009 + 5 = 5014, the code looked
        ' up on this line, with 24 because the ordinal is not 1.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Last row of the higher course id. Ordinals run from 1 to 9 without gaps. The same nine
        ' codes, 5010 to 5018, are used for the higher id in every Sub in this file.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(278, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' The second block is for course id 277, one below the first block's id. Here the codes
        ' are 5000 plus the ordinal, so ordinal 1 gets 5001. The fifth argument again follows the
        ' 27-then-24 pattern.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        ' Ordinal 5 in the lower block: 5000 + 5 = 5005, which sits nine below the 5014 passed at
        ' the same ordinal in the higher block.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Closes the lower block. Together the two blocks make eighteen calls, and their code
        ' ranges (5001 to 5009 and 5010 to 5018) do not overlap.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(277, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Uses the same two-block layout for course ids 585 and 584. Only the course id changes
    ''' between this Sub and the others. Each module row therefore has matching rows in every other
    ''' Sub, and an edit to one row has counterparts elsewhere in this file.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoGestaoProgramacaoSistemasInformaticos()
        ' Higher id 585 starts at code 5010 with 27, as the first row of every higher-id block
        ' does.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Ordinal 5 for 585: 5009 + 5 = 5014, passed with 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Ordinal 9 closes the 585 block with code 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(585, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' Lower id 584 starts at code 5001, again with 27 at ordinal 1.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        ' Ordinal 5 for 584: 5000 + 5 = 5005.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Ordinal 9 closes the 584 block with code 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(584, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Fills course ids 1536 and 1535. The existing comments in this Sub mark where each block
    ''' starts. Apart from the course ids, the rows match those of the other Subs row for row.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDeRecepcao()
        'Teste CURSO ID 1536
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' Ordinal 2 for 1536: 5009 + 2 = 5011, with 24 because only ordinal 1 passes 27.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Ordinal 5 for 1536 gives 5014, as in every other higher-id block.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Last row for 1536, with code 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1536, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        'Teste CURSO ID 1535
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Ordinal 2 for 1535: 5000 + 2 = 5002, with 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        ' Ordinal 5 for 1535 gives 5005.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Last row for 1535, with code 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1535, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Unlike the other Subs, this one fills three course ids in this order: 1396 with codes 5010
    ''' to 5018, then 1399 with a separate six-row list, then 1395 with codes 5001 to 5009. The 1396
    ''' and 1395 blocks follow the shared pattern. Course id 1399 is three above 1396 and is not
    ''' part of the one-apart pair.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDesignGrafico()
        ' First row of the 1396 block: code 5010 with 27.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Ordinal 5 for 1396: 5009 + 5 = 5014.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Ordinal 9 closes the 1396 block with code 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1396, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' The 1399 block is the only one with six ordinals instead of nine. Its codes are 4336
        ' plus the ordinal (4337 to 4342), and it passes 36 as the fifth argument on every row,
        ' ordinal 1 included.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1399, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1399, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1399, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        ' Ordinal 4 for 1399: 4336 + 4 = 4340, again with 36.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1399, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1399, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        ' Ordinal 6 closes the 1399 block: 4336 + 6 = 4342.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1399, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))

        ' The lower id 1395 goes back to the shared pattern, with code 5001 and 27 at ordinal 1.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        ' Ordinal 5 for 1395: 5000 + 5 = 5005.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Ordinal 9 closes the 1395 block with code 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1395, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Fills course ids 1731 and 1730, using the same two nine-row blocks as the other Subs.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoServicosJuridicos()
        ' First row for 1731: code 5010 with 27.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Ordinal 5 for 1731: 5009 + 5 = 5014.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Ordinal 9 closes the 1731 block with code 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1731, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' First row for 1730: code 5001 with 27.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        ' Ordinal 5 for 1730: 5000 + 5 = 5005.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Ordinal 9 closes the 1730 block with code 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1730, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Fills course ids 385 and 384, with the higher id first, as in every Sub.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoInstalacoesElectricas()
        ' First row for 385: code 5010 with 27.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Ordinal 5 for 385 gives 5014.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Ordinal 9 closes the 385 block with code 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(385, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' First row for 384: code 5001 with 27.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        ' Ordinal 5 for 384 gives 5005.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Ordinal 9 closes the 384 block with code 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(384, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Fills course ids 1121 and 1120, following the same row pattern.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoApoioInfancia()
        ' First row for 1121: code 5010 with 27.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Ordinal 5 for 1121: 5009 + 5 = 5014.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Ordinal 9 closes the 1121 block with code 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1121, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' First row for 1120: code 5001 with 27.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        ' Ordinal 5 for 1120: 5000 + 5 = 5005.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Ordinal 9 closes the 1120 block with code 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1120, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Fills course ids 1691 and 1690. The existing comments mark each block, and the rows match
    ''' the other Subs apart from the course ids.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoRestauracaoRestauranteBar()
        'Teste CURSO ID 1691
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' Ordinal 2 for 1691: 5009 + 2 = 5011, with 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Ordinal 5 for 1691 gives 5014.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Ordinal 9 closes the 1691 block with code 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1691, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        'Teste CURSO ID 1690
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Ordinal 2 for 1690: 5000 + 2 = 5002, with 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        ' Ordinal 5 for 1690 gives 5005.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Last row of the file: ordinal 9 for 1690, with code 5009 and 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1690, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

#End Region

End Class
