' Adds fixed lists of modules to fixed matrix records, each routine being a Shared Sub of
' hard-coded calls to InsereModuloComMatriz whose last argument is usually a module id resolved
' from an internal code by DaIDModuloPeloCodigoInterno. Five routines fill two matrices with nine
' positions each, and one fills four, always passing 27 as the fifth argument at position 1 and 24
' at positions 2 to 9. Two routines first call CriaNovoModuloCurricular and then look up the very
' codes they created, so that order must stay. The routines share no state, and one takes a
' provider name and resolves its matrix ids at run time instead of using literals.
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Data 'Necessário para preencher DataSet

Imports System.Data.SqlClient
Imports BriteRix.Actualizacoes_Funcoes2


Partial Public Class Actualizacoes_Funcoes


    ''' <summary>
    ''' Fills matrices 1355 and 1356 at positions 1 to 9. The first nine calls pass internal codes
    ''' 5001 to 5009 and the next nine pass 5010 to 5018, so position n of the first matrix gets
    ''' code 5000+n and position n of the second gets 5009+n, for example position 4 of 1356 gets
    ''' 5013. Each row calls DaIDModuloPeloCodigoInterno itself, just before its own insert.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDesignInterioresExteriores()
        'INSERIR OS MODULOS QUE FALTAM NA MATRIZ DO CURSO TÉCNICO DESIGN INTERIORES / EXTERIORES
        Call InsereModuloComMatriz(1355, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        ' Positions 2 to 9 pass 24 where position 1 passed 27, the same split used in every
        ' nine-position block in this file.
        Call InsereModuloComMatriz(1355, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        Call InsereModuloComMatriz(1355, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        Call InsereModuloComMatriz(1355, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        Call InsereModuloComMatriz(1355, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        Call InsereModuloComMatriz(1355, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        Call InsereModuloComMatriz(1355, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        Call InsereModuloComMatriz(1355, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        Call InsereModuloComMatriz(1355, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))

        ' The second matrix restarts at position 1 with 27 and pairs that position with code 5010.
        Call InsereModuloComMatriz(1356, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        Call InsereModuloComMatriz(1356, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        Call InsereModuloComMatriz(1356, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        Call InsereModuloComMatriz(1356, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        Call InsereModuloComMatriz(1356, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        Call InsereModuloComMatriz(1356, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        Call InsereModuloComMatriz(1356, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        Call InsereModuloComMatriz(1356, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        Call InsereModuloComMatriz(1356, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))
    End Sub


    ''' <summary>
    ''' Uses the same eighteen-call layout and the same codes, 5001 to 5018, as the design routine,
    ''' aimed at matrices 1916 and 1917, so a change to those codes has to be mirrored in every
    ''' routine that repeats them.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoRecuperacaoPatrimonio()
        'INSERIR OS MODULOS QUE FALTAM NAS MATRIZES DO CURSO VARIOS RAMOS DE RECUPERAÇÃO DE EDIFICIOS PATRIMONIAIS

        Call InsereModuloComMatriz(1916, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        Call InsereModuloComMatriz(1916, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        Call InsereModuloComMatriz(1916, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        Call InsereModuloComMatriz(1916, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        Call InsereModuloComMatriz(1916, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        Call InsereModuloComMatriz(1916, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        Call InsereModuloComMatriz(1916, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        Call InsereModuloComMatriz(1916, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        Call InsereModuloComMatriz(1916, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))

        ' Matrix 1917 receives codes 5010 to 5018, so position 9 here resolves code 5018.
        Call InsereModuloComMatriz(1917, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        Call InsereModuloComMatriz(1917, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        Call InsereModuloComMatriz(1917, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        Call InsereModuloComMatriz(1917, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        Call InsereModuloComMatriz(1917, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        Call InsereModuloComMatriz(1917, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        Call InsereModuloComMatriz(1917, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        Call InsereModuloComMatriz(1917, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        Call InsereModuloComMatriz(1917, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))
    End Sub

    ''' <summary>
    ''' Matrices 1872 and 2000 get the same two nine-code sequences. Their ids are not consecutive,
    ''' unlike the other pairs, so each literal has to be edited on its own.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoAnimacao2D3D()
        Call InsereModuloComMatriz(1872, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        Call InsereModuloComMatriz(1872, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        Call InsereModuloComMatriz(1872, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        Call InsereModuloComMatriz(1872, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        Call InsereModuloComMatriz(1872, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        Call InsereModuloComMatriz(1872, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        Call InsereModuloComMatriz(1872, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        Call InsereModuloComMatriz(1872, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        Call InsereModuloComMatriz(1872, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))


        ' Matrix 2000 takes codes 5010 to 5018 at positions 1 to 9.
        Call InsereModuloComMatriz(2000, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        Call InsereModuloComMatriz(2000, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        Call InsereModuloComMatriz(2000, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        Call InsereModuloComMatriz(2000, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        Call InsereModuloComMatriz(2000, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        Call InsereModuloComMatriz(2000, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        Call InsereModuloComMatriz(2000, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        Call InsereModuloComMatriz(2000, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        Call InsereModuloComMatriz(2000, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))
    End Sub

    ''' <summary>
    ''' Matrices 316 and 317 receive codes 5001 to 5009 and 5010 to 5018, with the same positions
    ''' and fifth-argument values as the routines above.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoMarketing20052006()
        Call InsereModuloComMatriz(316, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        Call InsereModuloComMatriz(316, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        Call InsereModuloComMatriz(316, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        Call InsereModuloComMatriz(316, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        Call InsereModuloComMatriz(316, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        Call InsereModuloComMatriz(316, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        Call InsereModuloComMatriz(316, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        Call InsereModuloComMatriz(316, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        Call InsereModuloComMatriz(316, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))

        ' Position n here maps to code 5009+n, so position 6 gets 5015.
        Call InsereModuloComMatriz(317, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        Call InsereModuloComMatriz(317, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        Call InsereModuloComMatriz(317, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        Call InsereModuloComMatriz(317, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        Call InsereModuloComMatriz(317, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        Call InsereModuloComMatriz(317, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        Call InsereModuloComMatriz(317, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        Call InsereModuloComMatriz(317, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        Call InsereModuloComMatriz(317, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))
    End Sub

    ''' <summary>
    ''' Matrices 1275 and 1276 get the same nine-plus-nine layout. Nothing in this file checks
    ''' whether a row already exists before each call, so any handling of repeats rests with
    ''' InsereModuloComMatriz.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoCantariaArtistica20062007()
        Call InsereModuloComMatriz(1275, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        Call InsereModuloComMatriz(1275, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        Call InsereModuloComMatriz(1275, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        Call InsereModuloComMatriz(1275, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        Call InsereModuloComMatriz(1275, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        Call InsereModuloComMatriz(1275, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        Call InsereModuloComMatriz(1275, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        Call InsereModuloComMatriz(1275, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        Call InsereModuloComMatriz(1275, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))

        ' The second block again restarts at position 1 with 27.
        Call InsereModuloComMatriz(1276, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        Call InsereModuloComMatriz(1276, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        Call InsereModuloComMatriz(1276, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        Call InsereModuloComMatriz(1276, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        Call InsereModuloComMatriz(1276, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        Call InsereModuloComMatriz(1276, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        Call InsereModuloComMatriz(1276, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        Call InsereModuloComMatriz(1276, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        Call InsereModuloComMatriz(1276, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))
    End Sub

    ''' <summary>
    ''' Fills four matrices in the order 1102, 1101, 1100, 1099. The first two resolve internal
    ''' codes through DaIDModuloPeloCodigoInterno. The last two pass module ids as literals, so what
    ''' the lookup returns has no effect on them.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoAdministracaoNaval20062007()
        ' Here the first matrix handled, 1102, takes the 5010 to 5018 sequence, and the second
        ' takes 5001 to 5009.
        Call InsereModuloComMatriz(1102, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        Call InsereModuloComMatriz(1102, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        Call InsereModuloComMatriz(1102, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        Call InsereModuloComMatriz(1102, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        Call InsereModuloComMatriz(1102, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        Call InsereModuloComMatriz(1102, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        Call InsereModuloComMatriz(1102, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        Call InsereModuloComMatriz(1102, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        Call InsereModuloComMatriz(1102, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))

        ' Matrix 1101 takes codes 5001 to 5009, so position n maps to code 5000+n.
        Call InsereModuloComMatriz(1101, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        Call InsereModuloComMatriz(1101, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        Call InsereModuloComMatriz(1101, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        Call InsereModuloComMatriz(1101, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        Call InsereModuloComMatriz(1101, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        Call InsereModuloComMatriz(1101, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        Call InsereModuloComMatriz(1101, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        Call InsereModuloComMatriz(1101, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        Call InsereModuloComMatriz(1101, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))

        ' The literal ids run from 98 to 106, so position k passes 97+k: position 1 gets 98 and
        ' position 9 gets 106.
        Call InsereModuloComMatriz(1100, 1, "", "", 27, 1, 98)
        Call InsereModuloComMatriz(1100, 2, "", "", 24, 1, 99)
        Call InsereModuloComMatriz(1100, 3, "", "", 24, 1, 100)
        Call InsereModuloComMatriz(1100, 4, "", "", 24, 1, 101)
        Call InsereModuloComMatriz(1100, 5, "", "", 24, 1, 102)
        Call InsereModuloComMatriz(1100, 6, "", "", 24, 1, 103)
        Call InsereModuloComMatriz(1100, 7, "", "", 24, 1, 104)
        Call InsereModuloComMatriz(1100, 8, "", "", 24, 1, 105)
        Call InsereModuloComMatriz(1100, 9, "", "", 24, 1, 106)

        ' The literals 89 to 97 give position k the value 88+k, ending at 97, one below the first
        ' literal used for matrix 1100.
        Call InsereModuloComMatriz(1099, 1, "", "", 27, 1, 89)
        Call InsereModuloComMatriz(1099, 2, "", "", 24, 1, 90)
        Call InsereModuloComMatriz(1099, 3, "", "", 24, 1, 91)
        Call InsereModuloComMatriz(1099, 4, "", "", 24, 1, 92)
        Call InsereModuloComMatriz(1099, 5, "", "", 24, 1, 93)
        Call InsereModuloComMatriz(1099, 6, "", "", 24, 1, 94)
        Call InsereModuloComMatriz(1099, 7, "", "", 24, 1, 95)
        Call InsereModuloComMatriz(1099, 8, "", "", 24, 1, 96)
        Call InsereModuloComMatriz(1099, 9, "", "", 24, 1, 97)
    End Sub

    ''' <summary>
    ''' Resolves three matrix ids at run time with
    ''' Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina, each from NomeProvider, 5255 and a
    ''' pair of numbers (120 and 20, 118 and 21, 122 and 22). It then inserts codes 3659 to 3663 at
    ''' positions 1 to 5 of each matrix, every call passing 36 and 1. Position k gets code 3658+k,
    ''' so position 3 gets 3661.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoMuseologiaGestaoPetrimonio( _
    ByVal NomeProvider As String)

        Dim NovoIDMatriz As Integer

        ' Whatever integer this returns is used unchanged as the first argument of the next five
        ' calls. NomeProvider goes only to these lookups and is never passed to the insert calls.
        NovoIDMatriz = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5255, 120, 20)
        ' These insert calls name Actualizacoes_Funcoes2 explicitly, while the other routines call
        ' InsereModuloComMatriz unqualified.
        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovoIDMatriz, _
            1, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3659))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovoIDMatriz, _
            2, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3660))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovoIDMatriz, _
            3, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3661))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovoIDMatriz, _
            4, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3662))

        ' Position 5 closes the block at code 3663. Every position in this routine passes 36, with
        ' no separate value for position 1 as in the nine-position blocks.
        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovoIDMatriz, _
            5, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3663))

        ' Each resolved id is kept in its own variable, so the earlier blocks keep their own
        ' targets.
        Dim NovaIDMatriz1 As Integer
        ' This lookup differs from the first only in its last two numbers, 118 and 21.
        NovaIDMatriz1 = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5255, 118, 21)
        ' Uses the same five codes and values as the NovoIDMatriz block, now against
        ' NovaIDMatriz1.
        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz1, _
            1, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3659))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz1, _
            2, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3660))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz1, _
            3, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3661))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz1, _
            4, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3662))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz1, _
            5, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3663))

        Dim NovaIDMatriz2 As Integer
        ' The third lookup uses 122 and 22, and its result feeds the final five inserts.
        NovaIDMatriz2 = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5255, 122, 22)
        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz2, _
            1, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3659))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz2, _
            2, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3660))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz2, _
            3, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3661))

        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz2, _
            4, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3662))

        ' Position 5 with code 3663 ends the routine, so each of the three resolved matrices
        ' receives exactly five calls.
        Call Actualizacoes_Funcoes2.InsereModuloComMatriz( _
            NovaIDMatriz2, _
            5, "", "", _
            36, 1, _
            DaIDModuloPeloCodigoInterno(3663))
    End Sub
    
    ''' <summary>
    ''' Makes one insert, at position 7 of matrix 2272, with 25 and code 5089. Unlike the two
    ''' routines below, it creates no module first, so code 5089 must already resolve when this
    ''' runs.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoOrganizacaoEventos()

        'Inserir Módulo 7.2 - Organização de Eventos - Nesta Matriz

        Call InsereModuloComMatriz(2272, 7, "", "", 25, 1, DaIDModuloPeloCodigoInterno(5089))

    End Sub

    ''' <summary>
    ''' Creates three modules and then inserts them into matrix 2172. The last argument of each
    ''' CriaNovoModuloCurricular call (5622, 5623, 5624) is the internal code looked up later. Its
    ''' first argument (1, 4, 12) matches the insert position, and its 33 matches the insert's fifth
    ''' argument. The lookups can only find these modules if creation has already run, so the two
    ''' groups must keep this order.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoSistemasInformacaoGeografica()

        '****************************************
        'Criar Modulo 1.1 - Portugal - Espaços Internos e Externos - 33 Horas
        Call CriaNovoModuloCurricular(1, "A1", "Portugal - Espaços Internos e Externos", 33, 5622)

        'Criar Módulo 4.1 - O quadro natural de Portugal - A cobertura vegetal - 33 Horas
        Call CriaNovoModuloCurricular(4, "A2", "O quadro natural de Portugal - A cobertura vegetal", 33, 5623)

        'Criar Módulo 12.1 - A geografia e a geoinformação - 33 Horas
        Call CriaNovoModuloCurricular(12, "A3", "A geografia e a geoinformação", 33, 5624)
        '****************************************

        '****************************************
        'Inserir os Módulos 1.1, 4.1 e 12.1 - 33 Horas - Na matriz do Curso Técnico de Sistemas de Informação Geográfica
        Call InsereModuloComMatriz(2172, 1, "", "", 33, 1, DaIDModuloPeloCodigoInterno(5622))
        ' Position 4 takes code 5623, the module made by the second CriaNovoModuloCurricular call.
        Call InsereModuloComMatriz(2172, 4, "", "", 33, 1, DaIDModuloPeloCodigoInterno(5623))
        ' Position 12 pairs with code 5624. Only positions 1, 4 and 12 are added here, so the
        ' numbering has gaps.
        Call InsereModuloComMatriz(2172, 12, "", "", 33, 1, DaIDModuloPeloCodigoInterno(5624))
        '****************************************

    End Sub

    ''' <summary>
    ''' Applies the same create-then-insert pattern to matrix 2233. Codes 5625 and 5626 are created
    ''' with 20, then inserted at positions 21 and 22 with 20 and 1. Moving the inserts above the
    ''' creations would run the lookups before the modules exist.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoInterpreteDancaContemporanea()

        '****************************************
        'Criar Modulo 21 - 20h
        Call CriaNovoModuloCurricular(21, "21", "Introdução à Morfologia do Aparelho Fonador / A Voz como Instrumento de Trabalho", 20, 5625)

        'Criar Modulo 22 - 20h
        Call CriaNovoModuloCurricular(22, "22", "Texto e Elocução", 20, 5626)
        '****************************************

        '****************************************
        'Inserir os Módulos 21 e 22 - 20h - Na matriz do Curso de Dança Contemporânea
        Call InsereModuloComMatriz(2233, 21, "", "", 20, 1, DaIDModuloPeloCodigoInterno(5625))
        ' Position 22 resolves code 5626, the second module created above.
        Call InsereModuloComMatriz(2233, 22, "", "", 20, 1, DaIDModuloPeloCodigoInterno(5626))
        '****************************************

    End Sub

End Class
