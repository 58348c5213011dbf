' Adds a fixed list of entries through Actualizacoes_Funcoes2.InsereModuloComMatriz, one call per
' position, grouped by the first argument (87, 89, 88, 90, 86, 85, then 84 down to 72). In most
' groups the last argument is found at run time by passing a numeric code to
' Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno. Groups 84, 82, 81, 74, 73 and 72 pass that
' argument as a literal instead. Fifteen positions first call CriaNovoModuloCurricular with a code
' and then look that same code up, so each create must come before its lookup. The calls run in
' written order with no branching or error handling, so an exception stops the remaining calls and
' this sub does nothing to undo earlier ones.
Imports Microsoft.VisualBasic
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Web
Imports MilaLia.Core
Imports MilaLia.Core.Ext


Imports System.Data.SqlClient

Partial Public Class Actualizacoes_Funcoes


#Region "Funcoes para ir buscar modulos em falta"


    ''' <summary>
    ''' Takes no input and returns nothing. The sub makes no checks of its own, so every statement
    ''' runs unconditionally. The only order the code here ties down is that each
    ''' CriaNovoModuloCurricular call comes before the DaIDModuloPeloCodigoInterno lookup of the
    ''' code it receives.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoJardinagemEspacosVerdes()
        ' Group 87 covers positions 1 to 8, and the looked-up code is 2048 plus the position, so
        ' position 1 resolves 2049 and position 8 resolves 2056. In every call in this sub the
        ' third and fourth arguments are empty strings and the sixth is 1. The lookup is evaluated
        ' as an argument, so it runs before InsereModuloComMatriz is entered.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(87, 1, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2049))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(87, 2, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2050))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(87, 3, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2051))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(87, 4, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2052))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(87, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2053))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(87, 6, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2054))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(87, 7, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2055))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(87, 8, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2056))
        ' Group 89 covers positions 1 to 11, with code = 2078 + position, so position 1 gives 2079
        ' and position 11 gives 2089. It is written before group 88, although group 88's codes sit
        ' between groups 87 and 90.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 1, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2079))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 2, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2080))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2081))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 4, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2082))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 5, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2083))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 6, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2084))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2085))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 8, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2086))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 9, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2087))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 10, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2088))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(89, 11, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2089))

        ' Group 88 covers positions 1 to 3, with code = 2056 + position (2057 to 2059). This
        ' carries on directly from the 2056 that group 87 used at position 8.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(88, 1, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2057))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(88, 2, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2058))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(88, 3, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2059))


        ' Group 90 covers positions 1 to 15, with code = 2059 + position; for example, position 1
        ' gives 2060 and position 14 gives 2073. The fifth argument varies between 25, 30 and 35.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 1, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2060))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 2, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2061))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2062))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 4, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2063))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2064))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 6, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2065))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2066))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 8, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2067))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 9, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2068))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 10, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2069))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 11, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2070))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 12, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2071))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 13, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2072))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 14, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2073))

        ' Position 15 resolves 2059 + 15 = 2074, the last position before the pattern is broken at
        ' position 16.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 15, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2074))

        ' Creates the entry with code 5109, which the next line looks up. If this call were moved
        ' below that line, the lookup would run before the code had been created. Its first
        ' argument 16 matches the position used next, and its 35 matches the next call's fifth
        ' argument.
        CriaNovoModuloCurricular(16, "16", "Metodologia Projectual", 35, 5109)
        ' Position 16 uses the freshly created 5109, not the 2075 that the 2059 + position pattern
        ' would give.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 16, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5109))
        ' Positions 17 to 19 go back to the pattern: 2059 + 17 = 2076 up to 2078, just below the
        ' 2079 that opens group 89.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 17, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2076))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 18, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2077))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(90, 19, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2078))


        ' Every entry in group 86 is created in this sub. Each CriaNovoModuloCurricular call is
        ' followed by an insert whose position equals the create call's first argument, whose
        ' fifth argument equals the create call's fourth, and whose lookup code equals its last.
        ' For example, create(1, …, 18, 5110) pairs with insert(86, 1, …, 18, …, lookup 5110).
        CriaNovoModuloCurricular(1, "Q1", "Estrutura Atómica. Tabela Periódica. Ligação Química", 18, 5110)
        ' The codes for group 86 run 5109 + position, from 5110 up to 5123, continuing from the
        ' 5109 created for group 90.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 1, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5110))
        CriaNovoModuloCurricular(2, "E.Q1", "Modelo Quântico para o Átomo", 9, 5111)
        ' Position 2 repeats the create call's 9 as its fifth argument. Changing the value in only
        ' one of the two calls would leave them out of step.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 2, "", "", 9, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5111))
        CriaNovoModuloCurricular(3, "Q2", "Soluções", 18, 5112)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 3, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5112))
        CriaNovoModuloCurricular(4, "E.Q2", "Colóides e Suspensões", 6, 5113)
        ' Odd positions 1 to 9 carry 18, while even positions 2 to 8 carry 9 or 6. Position 10
        ' carries 12, positions 11 and 12 both carry 18, and positions 13 and 14 carry 9.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 4, "", "", 6, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5113))
        CriaNovoModuloCurricular(5, "Q3", "Reacções Químicas. Equilíbrio Químico Homogéneo", 18, 5114)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 5, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5114))
        CriaNovoModuloCurricular(6, "E.Q3", "Equilíbrio Químico Heterogéneo", 6, 5115)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 6, "", "", 6, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5115))
        CriaNovoModuloCurricular(7, "Q4", "Equilíbrio de Ácido-base", 18, 5116)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 7, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5116))
        CriaNovoModuloCurricular(8, "E.Q4", "Titulações Ácido-base", 6, 5117)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 8, "", "", 6, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5117))
        CriaNovoModuloCurricular(9, "Q5", "Equilíbrio de Oxidação-redução", 18, 5118)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 9, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5118))
        CriaNovoModuloCurricular(10, "E.Q5", "Electroquímica", 12, 5119)
        ' Position 10 resolves 5109 + 10 = 5119, and both its create call and its insert carry 12.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 10, "", "", 12, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5119))
        CriaNovoModuloCurricular(11, "Q6", "Estado Físico das Substâncias e Interacções Moleculares. Estado Gasoso", 18, 5120)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 11, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5120))
        CriaNovoModuloCurricular(12, "Q7", "Compostos Orgânicos. Reacções Químicas", 18, 5121)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 12, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5121))
        CriaNovoModuloCurricular(13, "E1.Q7", "Polímeros e Materiais Polímeros", 9, 5122)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 13, "", "", 9, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5122))
        CriaNovoModuloCurricular(14, "E2.Q7", "Ligas Metálicas, Materias Cerâmicos e Compósitos", 9, 5123)
        ' This is the last pair of group 86, position 14 with code 5109 + 14 = 5123. Every one of
        ' the fourteen positions is both created and inserted.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(86, 14, "", "", 9, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5123))

        ''moduloes Fisica e Quimica

        Actualizacoes_Funcoes2.InsereModuloComMatriz(85, 1, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1954))

        ' Group 85, which starts with the call above, uses code = 1953 + position, so position 2
        ' gives 1955 and position 8 gives 1961. Position 3 is the only one here whose fifth
        ' argument is 24; the rest carry 18.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(85, 2, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1955))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(85, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1956))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(85, 4, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1957))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(85, 5, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1958))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(85, 6, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1959))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(85, 7, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1960))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(85, 8, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1961))

        ''moduloes Produção Audiovisuais

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 1, "", "", 36, 1, 20)

        ' Group 84 passes the last argument as a literal with no DaIDModuloPeloCodigoInterno
        ' lookup. It follows value = position + 19, so position 2 passes 21 and position 16 passes
        ' 35. These values reach InsereModuloComMatriz exactly as written.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 2, "", "", 36, 1, 21)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 3, "", "", 27, 1, 22)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 4, "", "", 36, 1, 23)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 5, "", "", 36, 1, 24)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 6, "", "", 27, 1, 25)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 7, "", "", 21, 1, 26)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 8, "", "", 27, 1, 27)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 9, "", "", 27, 1, 28)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 10, "", "", 27, 1, 29)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 11, "", "", 36, 1, 30)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 12, "", "", 36, 1, 31)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 13, "", "", 36, 1, 32)

        ' Position 14 is the only one in group 84 with 30 as its fifth argument. The others carry
        ' 36, 27 or 21.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 14, "", "", 30, 1, 33)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 15, "", "", 36, 1, 34)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(84, 16, "", "", 36, 1, 35)

        ''moduloes Som

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 1, "", "", 0, 1, 113)

        ' In group 82 the fifth argument is 0 in every call, and the last argument is a literal.
        ' For positions 1 to 12 that literal is position + 112, so position 2 passes 114 and
        ' position 12 passes 124.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 2, "", "", 0, 1, 114)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 3, "", "", 0, 1, 115)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 4, "", "", 0, 1, 116)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 5, "", "", 0, 1, 117)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 6, "", "", 0, 1, 118)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 7, "", "", 0, 1, 119)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 8, "", "", 0, 1, 120)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 9, "", "", 0, 1, 121)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 10, "", "", 0, 1, 122)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 11, "", "", 0, 1, 123)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 12, "", "", 0, 1, 124)

        ' From position 13 the literal is position + 113: 126, 127 and 128 for positions 13 to 15.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 13, "", "", 0, 1, 126)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 14, "", "", 0, 1, 127)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 15, "", "", 0, 1, 128)

        ' Position 16 takes 125, the one value in the range 113 to 128 that positions 1 to 15 do
        ' not use.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(82, 16, "", "", 0, 1, 125)

        ''mOdulos Reparação de Iluminação

        Actualizacoes_Funcoes2.InsereModuloComMatriz(83, 1, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2929))

        ' Group 83 uses code = 2928 + position, from 2929 for position 1 to 2934 for position 6.
        ' Every call carries 33 as its fifth argument.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(83, 2, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2930))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(83, 3, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2931))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(83, 4, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2932))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(83, 5, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2933))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(83, 6, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2934))

        ''moduloes video 

        Actualizacoes_Funcoes2.InsereModuloComMatriz(81, 1, "", "", 0, 1, 107)

        ' Group 81 follows the same form as group 82: a fifth argument of 0 and a literal last
        ' argument. Here the literal is position + 106, from 107 to 112, ending just below the 113
        ' that opens group 82.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(81, 2, "", "", 0, 1, 108)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(81, 3, "", "", 0, 1, 109)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(81, 4, "", "", 0, 1, 110)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(81, 5, "", "", 0, 1, 111)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(81, 6, "", "", 0, 1, 112)

        ''modulos tecnico folclore

        Actualizacoes_Funcoes2.InsereModuloComMatriz(80, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))

        ' Group 80 uses code = 4342 + position (4343 to 4348), and every call carries 36.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(80, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(80, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(80, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(80, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(80, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))

        ''modulos Tecnico de Artes Circenses

        Actualizacoes_Funcoes2.InsereModuloComMatriz(79, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))

        ' Group 79 uses code = 4336 + position (4337 to 4342). This block sits directly below
        ' group 80's 4343.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(79, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(79, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(79, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(79, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(79, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))

        ''curso Tecnico Artes Dramaticas

        Actualizacoes_Funcoes2.InsereModuloComMatriz(78, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))

        ' Group 78 uses code = 4330 + position, so position 1 gives 4331 and position 6 gives
        ' 4336.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(78, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(78, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(78, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(78, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(78, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))


        'Curso Tecnico Artes Plasticas

        Actualizacoes_Funcoes2.InsereModuloComMatriz(77, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))

        ' Group 77 uses code = 4324 + position (4325 to 4330). Groups 77 to 80 together cover 4325
        ' to 4348 in consecutive blocks of six, all with 36.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(77, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(77, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(77, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(77, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(77, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))

        ''Tecnico Mediador

        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))

        ' Group 76 uses code = 5009 + position, so position 2 resolves 5011 and position 9
        ' resolves 5018. Position 1 carries 27 as its fifth argument, and positions 2 to 9 carry
        ' 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))

        ' Position 9 resolves 5018, the last code of group 76.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(76, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ''curso Tc gestao e animacao de equipamento social

        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))

        ' Group 75 uses code = 5000 + position (5001 to 5009), just below group 76's 5010. It has
        ' the same pattern of 27 at position 1 and 24 afterwards.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))

        Actualizacoes_Funcoes2.InsereModuloComMatriz(75, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

        ''curso Tm como cozinheiro

        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 1, "", "", 27, 1, 98)

        ' Group 74 passes a literal last argument equal to position + 97 (98 to 106). It also has
        ' 27 at position 1 and 24 at the other positions.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 2, "", "", 24, 1, 99)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 3, "", "", 24, 1, 100)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 4, "", "", 24, 1, 101)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 5, "", "", 24, 1, 102)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 6, "", "", 24, 1, 103)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 7, "", "", 24, 1, 104)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 8, "", "", 24, 1, 105)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(74, 9, "", "", 24, 1, 106)

        ''CURSO TM ferro mecanica

        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 1, "", "", 27, 1, 89)

        ' Group 73 passes literal last arguments equal to position + 88 (89 to 97), ending just
        ' below group 74's 98. It has the same 27-then-24 pattern.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 2, "", "", 24, 1, 90)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 3, "", "", 24, 1, 91)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 4, "", "", 24, 1, 92)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 5, "", "", 24, 1, 93)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 6, "", "", 24, 1, 94)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 7, "", "", 24, 1, 95)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 8, "", "", 24, 1, 96)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(73, 9, "", "", 24, 1, 97)

        ''curso Tm Contabilidade

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 1, "", "", 30, 1, 1)

        ' Group 72 passes a literal last argument equal to the position itself (1 to 12). The
        ' fifth argument varies per position: 30, 24, 24, 27, 21, 27, 24, 36, 24, 36, 21, 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 2, "", "", 24, 1, 2)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 3, "", "", 24, 1, 3)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 4, "", "", 27, 1, 4)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 5, "", "", 21, 1, 5)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 6, "", "", 27, 1, 6)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 7, "", "", 24, 1, 7)

        ' Positions 8 and 10 are the only ones in group 72 that carry 36.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 8, "", "", 36, 1, 8)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 9, "", "", 24, 1, 9)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 10, "", "", 36, 1, 10)

        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 11, "", "", 21, 1, 11)

        ' This is the final call, position 12 with literal 12. The sub then returns without any
        ' result or status, so callers learn of a failure only through an exception.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(72, 12, "", "", 24, 1, 12)

    End Sub

#End Region

End Class
