' Registers fixed lists of rows, one Actualizacoes_Funcoes2.InsereModuloComMatriz call per row.
' Each call carries a group number, a position within that group, two empty strings, a numeric
' fifth argument, the constant 1 and an id value. The id is either a literal or the result of
' Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno for a four-digit code, evaluated just before
' its own insert call. The methods take no parameters and share no state, so each can run on its
' own, and each runs its calls strictly top to bottom. Several methods send identical row sets to
' different group numbers, so the code blocks 4337–4348 and 5001–5018 recur across the file.
Imports MilaLia.Core
Imports MilaLia.Core.Ext
Imports SubSonic

Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Fills seven groups in turn. Groups 103, 99, 102 and 98 get complete runs starting at
    ''' position 1, then group 109 starts at position 6 and group 110 at position 12, so lower
    ''' positions for those last two are not supplied by this method. The number at the end of each
    ''' existing HTML-style heading comment matches the first argument of the rows beneath it.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoQuimicaIndustrial()

        ' Group 103 takes positions 1 to 6 with codes 4343 to 4348, so position p looks up code
        ' 4342 + p; for example position 4 gives 4342 + 4 = 4346. Every row in this run passes 36
        ' as the fifth argument.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(103, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343)) '253211CP7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(103, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344)) '259621VC7462 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(103, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345)) '554333VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(103, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346)) '512186VC7454 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(103, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347)) '511519VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(103, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348)) '528932VC7460 

        '<!--Curso MT - Técnico em Análises Laboratoriais/2004 - 99 -->
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010)) '532597VC7461 
        ' Group 99 follows the rule code = 5009 + position, so position 1 uses 5010 and position 2
        ' uses 5011. Only position 1 passes 27 as the fifth argument and positions 2 to 9 pass 24,
        ' a split repeated in every run that uses codes 5001–5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011)) '532475VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012)) '544199VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013)) '554562VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014)) '520998VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015)) '570389VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016)) '545068VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017)) '547013VC7461 
        ' Position 9 closes the run with code 5009 + 9 = 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(99, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018)) '574724VC7461 

        '<!--Curso MT - Técnico em QUÍMICA DE PETRÓLEO/2004 - 102 -->
        Actualizacoes_Funcoes2.InsereModuloComMatriz(102, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337)) '253211CP7460 
        ' Group 102 mirrors group 103 one code block lower: position p looks up 4336 + p, so
        ' position 3 gives 4339 where group 103 used 4345. The fifth argument stays 36 throughout.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(102, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338)) '259621VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(102, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339)) '554333VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(102, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340)) '512186VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(102, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341)) '511519VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(102, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342)) '528932VC7461 

        '<!--Curso MT - Técnico em Análises Laboratoriais/2004 - 98 -->
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001)) '532597VC7460 
        ' Group 98 uses code = 5000 + position, so position 5 gives 5005, with the same 27-then-24
        ' fifth-argument pattern as group 99. In every adjacent pair of groups in this file (99
        ' and 98, 103 and 102, and the pairs in the later methods), the larger group number gets
        ' the higher code block.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002)) '532475VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003)) '544199VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004)) '554562VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005)) '520998VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006)) '570389VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007)) '545068VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008)) '547013VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(98, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009)) '574724VC7460 

        '<!--Curso MT - Técnico em Química Ambiental - 109 -->
        Actualizacoes_Funcoes2.InsereModuloComMatriz(109, 6, "", "", 18, 1, 159) '236583VC7462 XM347 
        ' Group 109 passes literal ids 159 to 162 instead of looking them up, so these rows bypass
        ' DaIDModuloPeloCodigoInterno and keep the same ids whatever the lookup returns. The first
        ' row passes 18 as the fifth argument and the rest pass 36. The XM number in each trailing
        ' note rises by one alongside the literal id.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(109, 7, "", "", 36, 1, 160) '528444VC7461 XM348 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(109, 8, "", "", 36, 1, 161) '531328VC7461 XM349 
        ' The id rule for this group is id = 153 + position, so position 9 gives 153 + 9 = 162.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(109, 9, "", "", 36, 1, 162) '554279VC7461 XM350 

        '<!--Curso SP - Seqüência Pedagógica Técnico Em Controle Ambiental - 110 -->
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 12, "", "", 20, 1, 186) '570897VM7453 
        ' Group 110 spans positions 12 to 32 with no gaps. Positions 12 to 15 pass literal ids 186
        ' to 189, so id = 174 + position. From position 16 onward the id comes from the lookup
        ' with code = 4885 + position, so position 20 looks up 4905.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 13, "", "", 36, 1, 187) '516864VC7454 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 14, "", "", 22, 1, 188) '520220VM7454 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 15, "", "", 36, 1, 189) '516150VC7460 
        ' This is the first row of group 110 whose id comes from a lookup. From here on, the fifth
        ' argument varies from row to row between 18 and 36, unlike the fixed 36 or 27-then-24
        ' patterns of the other runs.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 16, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4901)) '554163VM7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 17, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4902)) '520218VM7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 18, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4903)) '528567VM7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 19, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4904)) '531292VM7460 
        ' Position 20's trailing note lists two codes, as several later rows do. The call itself
        ' still passes a single looked-up id, so the note does not change what is inserted.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 20, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4905)) '516150VC7461/516864VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 21, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4906)) '531292VM7461/554163VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 22, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4907)) '520359VM7461/516728VM7461/517113VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 23, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4908)) '528567VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 24, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4909)) '516156VM7461/516855VM7461/569330VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 25, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4910)) '517117VM7461/516598VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 26, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4911)) '520218VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 27, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4912)) '544177VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 28, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4913)) '516727VM7461/516853VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 29, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4914)) '569820VM7461/570803VM7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 30, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4915)) '516864VC7461/516173VC7461 
        ' Position 31 repeats position 20's fifth argument (36) and trailing note, and position 32
        ' repeats position 21's (30). These rows differ only by position and by the lookup codes,
        ' 4916 and 4917 against 4905 and 4906.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 31, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4916)) '516150VC7461/516864VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(110, 32, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4917)) '531292VM7461/554163VM7461 
    End Sub

    ''' <summary>
    ''' Inserts into groups 4, 118, 3 and 117 exactly the row data the first method inserts into
    ''' groups 103, 99, 102 and 98, with the same positions, fifth arguments and lookup codes. Only
    ''' the first argument differs, and the two methods hold separate literal copies, so editing a
    ''' row here leaves its counterpart in the other method unchanged.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoAnalisesLaboratorial20042005()

        ' Group 4 reuses codes 4343 to 4348 at positions 1 to 6 (code = 4342 + position), each
        ' with 36, matching group 103 row for row.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(4, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343)) '253211CP7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(4, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344)) '259621VC7462 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(4, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345)) '554333VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(4, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346)) '512186VC7454 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(4, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347)) '511519VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(4, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348)) '528932VC7460 

        ' Group 118 takes the 5010–5018 block: position 1 passes 27 and positions 2 to 9 pass 24,
        ' as group 99 does.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010)) '532597VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011)) '532475VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012)) '544199VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013)) '554562VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014)) '520998VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015)) '570389VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016)) '545068VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017)) '547013VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(118, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018)) '574724VC7461 

        ' Group 3 uses codes 4337 to 4342, so position 6 looks up 4336 + 6 = 4342, matching group
        ' 102.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(3, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337)) '253211CP7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(3, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338)) '259621VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(3, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339)) '554333VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(3, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340)) '512186VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(3, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341)) '511519VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(3, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342)) '528932VC7461 

        ' Group 117 closes the method with the 5001–5009 block, the lower-code counterpart of
        ' group 118 above.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001)) '532597VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002)) '532475VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003)) '544199VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004)) '554562VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005)) '520998VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006)) '570389VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007)) '545068VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008)) '547013VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(117, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009)) '574724VC7460 

    End Sub

    ''' <summary>
    ''' Inserts two nine-row runs, first into group 404 and then into group 403. The three methods
    ''' below repeat the same two runs, with the same positions, fifth arguments and codes, for
    ''' groups 1492/1491, 1454/1453 and 1518/1517.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoMecatronica()
        ' Each call looks up its id just before inserting, so each group triggers nine lookups.
        ' The rule is code = 5009 + position, so position 7 looks up 5016.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010)) '532597VC7461
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011)) '532475VC7461
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012)) '544199VC7461
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013)) '554562VC7461
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014)) '520998VC7461
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015)) '570389VC7461
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016)) '545068VC7461
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017)) '547013VC7461
        Actualizacoes_Funcoes2.InsereModuloComMatriz(404, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018)) '574724VC7461

        ' Group 403 takes codes 5001 to 5009 (code = 5000 + position), with 27 at position 1 and
        ' 24 after it: the lower-code half of the pair.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001)) '532597VC7460
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002)) '532475VC7460
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003)) '544199VC7460
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004)) '554562VC7460
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005)) '520998VC7460
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006)) '570389VC7460
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007)) '545068VC7460
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008)) '547013VC7460
        Actualizacoes_Funcoes2.InsereModuloComMatriz(403, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009)) '574724VC7460
    End Sub

    ''' <summary>
    ''' Inserts the same two runs as the 404/403 method. Group 1492 receives the 5010–5018 codes and
    ''' group 1491 the 5001–5009 codes.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoManutencaoIndustrialAeronaves()
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010)) '532597VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011)) '532475VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012)) '544199VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013)) '554562VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014)) '520998VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015)) '570389VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016)) '545068VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017)) '547013VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1492, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018)) '574724VC7461 

        ' In group 1491, position 9 resolves code 5000 + 9 = 5009, the last of the lower block.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001)) '532597VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002)) '532475VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003)) '544199VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004)) '554562VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005)) '520998VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006)) '570389VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007)) '545068VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008)) '547013VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1491, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009)) '574724VC7460 
    End Sub

    ''' <summary>
    ''' Another copy of the paired runs, this time for groups 1454 and 1453. No other argument in
    ''' these rows depends on the group number, so they line up exactly with the rows of the other
    ''' paired methods.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoManutencaoIndustrialMecatronica()
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010)) '532597VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011)) '532475VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012)) '544199VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013)) '554562VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014)) '520998VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015)) '570389VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016)) '545068VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017)) '547013VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1454, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018)) '574724VC7461 

        ' Group 1453's run uses the pattern shared by every 5001–5009 or 5010–5018 run: 27 at
        ' position 1, then eight rows of 24, which totals 27 + 8 × 24 = 219 across the run's fifth
        ' arguments.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001)) '532597VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002)) '532475VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003)) '544199VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004)) '554562VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005)) '520998VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006)) '570389VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007)) '545068VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008)) '547013VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1453, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009)) '574724VC7460 
    End Sub

    ''' <summary>
    ''' The last paired method, for groups 1518 and 1517, with the same row data as the methods
    ''' above.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoTransportes()
        ' Whatever DaIDModuloPeloCodigoInterno returns for a code, including a code it cannot
        ' match, goes straight into the insert call, because nothing here checks the result before
        ' using it.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010)) '532597VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011)) '532475VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012)) '544199VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013)) '554562VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014)) '520998VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015)) '570389VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016)) '545068VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017)) '547013VC7461 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1518, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018)) '574724VC7461 

        ' Group 1517 gets the 5001–5009 block and is inserted after group 1518's run, since the
        ' calls execute strictly in source order.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001)) '532597VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002)) '532475VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003)) '544199VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004)) '554562VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005)) '520998VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006)) '570389VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007)) '545068VC7460 
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008)) '547013VC7460 
        ' The file's final row: position 9 of group 1517 looks up 5000 + 9 = 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1517, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009)) '574724VC7460 
    End Sub

End Class
