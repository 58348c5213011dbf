


Partial Public Class Actualizacoes_Funcoes

#Region "Dados dos projectos"

    ''' <summary>
    ''' Inserts the modules of four courses, then positions 12 to 32 of matrix 110. Course 2200
    ''' takes codes 4343 to 4348, 2215 takes 5010 to 5018, 2199 takes 4337 to 4342, and 2214 takes
    ''' 5001 to 5009. Every call inserts without a prior check in this routine, so whether a second
    ''' run adds duplicate rows depends only on InsereModuloComMatriz.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoAnaliseLaboratorial()
        ' Course and matrix ids are literal keys, so each call acts on whatever rows carry these
        ' numbers in the database it runs against.
        Dim ID_CursoAerado As Integer = 2200
        ' Course 2199 is declared second, but its block runs third, after course 2215. The order
        ' of these declarations has no effect on the order of the inserts below.
        Dim ID_CursoConvidado As Integer = 2199
        ' Course 2215 gets the nine-module block that starts at code 5010. The other three
        ' routines give the same codes and hours to courses 939, 1015 and 958.
        Dim ID_CursoElaboradorAnalises As Integer = 2215
        ' Course 2214 gets the nine-module block that starts at code 5001. The other routines give
        ' that block to courses 938, 1014 and 957.
        Dim ID_CursoOperadorEtarConvidado As Integer = 2214
        ' Matrix 110 is used only from position 12 onward, after all four course blocks have run.
        ' This routine has no error handling of its own, so an exception from any course-block
        ' call ends it before any matrix row is reached.
        Dim ID_MatrizAerado As Integer = 110
        ' Each call passes the course id, the module's position, two empty strings, the hours, the
        ' flag 1 and the module id. The number given to DaIDModuloPeloCodigoInterno is an internal
        ' code, not a module id, and it is looked up again on every call. This block totals 6 × 36
        ' = 216 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoAerado, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
        ' Positions restart at 1 for each course, so a position says where a module sits inside
        ' its own course. In this block, position is the code minus 4342: for example, 4344 − 4342
        ' = 2.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoAerado, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoAerado, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoAerado, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
        ' Here 4347 − 4342 = 5. All six entries carry the same 36 hours, so changing one module's
        ' hours means editing only that call's literal.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoAerado, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoAerado, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))
        ' The first module has 27 hours and the other eight have 24 each, so the total is 27 + 8 ×
        ' 24 = 219 hours. Codes 5010 to 5018 recur in the other three routines, so changing a code
        ' here does not carry over to them.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' In this block, position is the code minus 5009: for example, 5011 − 5009 = 2. Only
        ' position 1 differs from the 24 hours that the other eight entries use.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Position 5 takes code 5014, since 5014 − 5009 = 5. Visual Basic evaluates arguments left
        ' to right, so this lookup runs after the literals and just before InsereModuloComMatriz
        ' is entered.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' The last call pairs position 9 with code 5018. The other three routines carry their own
        ' copies of these nine calls, so an edit here changes course 2215 only.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        ' This block has the same 6 × 36 = 216 hour layout as the first one, but uses codes 4337
        ' to 4342.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        ' In this block, position is the code minus 4336: for example, 4338 − 4336 = 2. The hours
        ' match the first block, at 36 each.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        ' Code 4342 ends this block, one below the 4343 where the first block starts. Together,
        ' the two six-module blocks use the twelve consecutive codes 4337 through 4348.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))
        ' This block has the same 27 + 8 × 24 = 219 hour layout, using codes 5001 to 5009. The
        ' four course blocks add up to 30 inserts and 870 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' In this block, position is the code minus 5000: for example, 5002 − 5000 = 2. The first
        ' entry again takes 27 hours and the rest take 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Code 5009 sits directly below 5010. The two nine-module blocks therefore cover the
        ' eighteen consecutive codes 5001 through 5018, with position 1 of each at 27 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

        ' Ids 186 to 189 go straight to InsereModuloComMatriz without DaIDModuloPeloCodigoInterno,
        ' so they must already be module ids. The values 4901 to 4917 below are internal codes and
        ' do go through the lookup.
        Dim ID_PMF As Integer = 186
        Dim ID_OrgaosDonos As Integer = 187
        Dim ID_GestaoResiduos As Integer = 188
        ' Ids 186 to 189 fill positions 12 to 15 with 20, 36, 22 and 36 hours, so these four
        ' inserts add 114 hours before any lookup is made.
        Dim ID_AnalisesLaboratorio As Integer = 189
        ' Code 4901 maps to position 16, so the position for any of these codes is the code minus
        ' 4885. For 4917 that gives 32, the last matrix position.
        Dim ID_AnalisesLaboratorio_TratamentoEquipamentos As Integer = 4901
        Dim ID_AnalisesLaboratorio_QualidadeResultados As Integer = 4902
        Dim ID_AnalisesLaboratorio_Amostragem As Integer = 4903
        Dim ID_AnalisesLaboratorio_CondutimetriaEmAguas As Integer = 4904
        Dim ID_AnalisesLaboratorio_DQO As Integer = 4905
        Dim ID_AnalisesLaboratorio_PHEmAguas As Integer = 4906
        Dim ID_AnalisesLaboratorio_SolidosEmAguas_Metodos As Integer = 4907
        Dim ID_AnalisesLaboratorio_SolidosEmAguas_Residuo As Integer = 4908
        Dim ID_AnalisesLaboratorio_SolidosEmAguas_Majs As Integer = 4909
        Dim ID_AnalisesLaboratorio_SolidosEmAguas_SolidoVolateis As Integer = 4910
        ' These seven declarations have no As clause, so their type comes from the literal when
        ' Option Infer is on. Each value is used once, as the argument to
        ' DaIDModuloPeloCodigoInterno below.
        Dim ID_AnalisesLaboratorio_BOD = 4911
        Dim ID_AnalisesLaboratorio_OD = 4912
        Dim ID_AnalisesLaboratorio_SulfuretosSulfatosFosfatosCloretos = 4913
        Dim ID_AnalisesLaboratorio_NitritosNitratos = 4914
        Dim ID_AnalisesLaboratorio_DureseMetais = 4915
        Dim ID_AnalisesLaboratorio_GestaoMateriasPrimaEReagentes = 4916
        ' Code 4917 is the last one declared. It feeds position 32, the final insert of the
        ' routine.
        Dim ID_AnalisesLaboratorio_QualidadeEControlo = 4917
        ' This variable holds the hours for position 12 only. Every other position takes a
        ' literal.
        Dim duracao As Double = 20
        ' The matrix id goes in the same first argument the course blocks use. Positions run from
        ' 12 to 32 with no gap, giving 21 modules and 564 hours. This routine does not touch
        ' positions 1 to 11.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 12, "", "", duracao, 1, ID_PMF)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 13, "", "", 36, 1, ID_OrgaosDonos)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 14, "", "", 22, 1, ID_GestaoResiduos)
        ' Positions 12 to 15 total 114 hours. The seventeen lookup-based positions that follow add
        ' 450, which together give the matrix total noted above.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 15, "", "", 36, 1, ID_AnalisesLaboratorio)
        ' From here each position takes one code from the list above, in declaration order: 4901
        ' at position 16 through 4917 at position 32. Adding a module in the middle means
        ' renumbering every later position by hand.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 16, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_TratamentoEquipamentos))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 17, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_QualidadeResultados))
        ' Position 18 takes code 4903 (4903 − 4885 = 18). Its 18 hours are the lowest of any
        ' matrix entry in this routine.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 18, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_Amostragem))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 19, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_CondutimetriaEmAguas))
        ' Position 20 takes code 4905 (4905 − 4885 = 20). From position 16 on, it is one of three
        ' 36-hour entries; the other two are positions 30 and 31.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 20, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_DQO))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 21, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_PHEmAguas))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 22, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_SolidosEmAguas_Metodos))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 23, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_SolidosEmAguas_Residuo))
        ' Positions 22, 24 and 25 each take 27 hours. Unlike the course blocks, hours in the
        ' matrix block change from one module to the next, so each literal must be checked on its
        ' own.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 24, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_SolidosEmAguas_Majs))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 25, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_SolidosEmAguas_SolidoVolateis))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 26, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_BOD))
        ' Position 27 takes 21 hours, as do positions 17 and 19. Code 4912 reaches it through the
        ' variable declared for it above.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 27, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_OD))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 28, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_SulfuretosSulfatosFosfatosCloretos))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 29, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_NitritosNitratos))
        ' Position 30 takes code 4915 (4915 − 4885 = 30) with 36 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 30, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_DureseMetais))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 31, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_GestaoMateriasPrimaEReagentes))
        ' This call is the last one. The routine returns nothing, so its caller gets no report
        ' from it about which inserts took effect.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_MatrizAerado, 32, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(ID_AnalisesLaboratorio_QualidadeEControlo))


    End Sub


    ''' <summary>
    ''' This routine uses the same four blocks as the lab-analysis routine, with the same codes,
    ''' hours and positions, applied to courses 943, 942, 939 and 938. Nothing is inserted into a
    ''' matrix here. Course 943 takes 4343 to 4348, 939 takes 5010 to 5018, 942 takes 4337 to 4342,
    ''' and 938 takes 5001 to 5009.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoConstrucaoCivilObrasEdificios()
        ' Course 943 gets the 4343 to 4348 block, with the same codes, positions and hours that
        ' the first routine gives course 2200.
        Dim ID_CursoConstrucaoCivil As Integer = 943
        ' Course 942 is declared second, but its block runs third, after course 939.
        Dim ID_CursoConvidado As Integer = 942
        ' Course 939 gets the nine-module block starting at code 5010. It runs second.
        Dim ID_CursoOrientaObras As Integer = 939
        ' This name is also used in the first routine, but there it holds 2214 and here it holds
        ' 938. Each variable is local to its own Sub, so the two never clash.
        Dim ID_CursoOperadorEtarConvidado As Integer = 938

        ' This block covers codes 4343 to 4348, for a total of 6 × 36 = 216 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivil, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivil, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivil, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivil, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivil, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
        ' Code 4348 gives position 6, since 4348 − 4342 = 6. This is the last entry of the block
        ' for course 943.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivil, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))

        ' This block covers codes 5010 to 5018, for a total of 27 + 8 × 24 = 219 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        ' Code 5014 gives position 5, since 5014 − 5009 = 5, at 24 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' After this call, course 939 has received positions 1 through 9.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOrientaObras, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' This block covers codes 4337 to 4342, for a total of 216 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        ' Code 4342 gives position 6, the last of course 942's six entries.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidado, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))

        ' This block covers codes 5001 to 5009, for a total of 219 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' The four blocks give 6 + 9 + 6 + 9 = 30 inserts and 216 + 219 + 216 + 219 = 870 hours,
        ' the same as the course part of the first routine. No matrix insert follows.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' This routine uses the same layout for courses 1019, 1015, 1018 and 1014. The ids are
    ''' declared in a different order from the order the blocks run. Course 1015 gets the
    ''' nine-module 5010 block, and course 1018 gets the six-module 4337 block.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoConstrucaoCivilTopografia()
        ' Course 1019 gets the 4343 to 4348 block. The ids here are used in the order they are
        ' declared: 1019, 1015, 1018, 1014.
        Dim ID_CursoConstrucaoCivilTopografia As Integer = 1019
        ' Course 1015 is declared second and its block runs second, taking codes 5010 to 5018.
        Dim ID_CursoTopografoAssistente As Integer = 1015
        ' Course 1018 is declared third and its six-module block runs third.
        Dim ID_CursoConvidadoTopografia As Integer = 1018
        ' Course 1014 takes the 5001 to 5009 block, which runs last.
        Dim ID_CursoOperadorEtarConvidado As Integer = 1014

        ' This block covers codes 4343 to 4348, for a total of 216 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilTopografia, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilTopografia, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilTopografia, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilTopografia, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilTopografia, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
        ' Code 4348 closes course 1019's block at position 6.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilTopografia, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))

        ' This block covers codes 5010 to 5018, for a total of 219 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Code 5018 gives position 9 (5018 − 5009 = 9), ending course 1015's block.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoTopografoAssistente, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' This block covers codes 4337 to 4342, for a total of 216 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoTopografia, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoTopografia, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoTopografia, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoTopografia, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoTopografia, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        ' Code 4342 gives position 6, the last entry for course 1018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoTopografia, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))

        ' This block covers codes 5001 to 5009, for a total of 219 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Code 5009 gives position 9 and ends the routine. This routine also makes 30 inserts
        ' totalling 870 hours, with no matrix insert.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorEtarConvidado, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' This routine uses the same layout for courses 962, 961, 958 and 957. Course 962 takes 4343
    ''' to 4348, 958 takes 5010 to 5018, 961 takes 4337 to 4342, and 957 takes 5001 to 5009.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoConstrucaoCivilEcoambiental()
        ' Course 962 gets the 4343 to 4348 block. Its block runs first, matching its place in the
        ' declarations.
        Dim ID_CursoConstrucaoCivilEcoambiental As Integer = 962
        ' Course 961 is declared second, but its block runs third, after course 958.
        Dim ID_CursoConvidadoEcoambiental As Integer = 961
        ' Course 958 gets the nine-module 5010 block and runs second.
        Dim ID_CursoElaboradorAnalises As Integer = 958
        ' Course 957 gets the 5001 to 5009 block, which runs last.
        Dim ID_CursoOperadorDeEtarConvidado As Integer = 957

        ' This block covers codes 4343 to 4348, for a total of 216 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilEcoambiental, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilEcoambiental, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilEcoambiental, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilEcoambiental, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilEcoambiental, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConstrucaoCivilEcoambiental, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))

        ' This block covers codes 5010 to 5018, for a total of 219 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        ' Code 5018 gives position 9, ending course 958's block.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoElaboradorAnalises, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' This block covers codes 4337 to 4342, for a total of 216 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoEcoambiental, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoEcoambiental, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoEcoambiental, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoEcoambiental, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoEcoambiental, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoConvidadoEcoambiental, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))

        ' This block covers codes 5001 to 5009, for a total of 219 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Code 5009 gives position 9. After this call the routine has made 30 inserts totalling
        ' 870 hours across courses 962, 958, 961 and 957.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(ID_CursoOperadorDeEtarConvidado, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub
#End Region

End Class
