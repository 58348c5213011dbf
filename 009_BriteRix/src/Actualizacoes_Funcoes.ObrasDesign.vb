' Registers a fixed list of module entries for six courses through hard-coded calls to
' Actualizacoes_Funcoes2. Each line resolves an internal module code with
' DaIDModuloPeloCodigoInterno. It then passes the resulting ID to InsereModuloComMatriz, together
' with a target number, a position, two empty strings, an hour count and the constant 1. The
' routines share no state and return nothing, and each is a flat list of calls run from top to
' bottom, so earlier calls finish before later ones start. No call is wrapped in exception
' handling, so an exception from any lookup or insert ends that routine and the calls after it are
' never made.
Imports SubSonic
Imports System.Data.SqlClient
Partial Public Class Actualizacoes_Funcoes
    ''' <summary>
    ''' Issues 30 calls in four blocks of 6, 9, 6 and 9, one block for each first-argument value
    ''' (981, 977, 980, 976). Within a block the position argument counts up from 1 without gaps,
    ''' and each step takes the next internal code of an ascending run. Position n is therefore
    ''' paired with the n-th code of that run, and inserting a row in the middle means renumbering
    ''' the positions and codes after it by hand.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoConstrucaoCivilInfraestruturasUrbanas()

        'CONSTRUÇÃO CIVIL - INFRAESTRUTURAS URBANAS
        ''**** MATRIZS 12 MESES - 36h - GRUPO A
        Actualizacoes_Funcoes2.InsereModuloComMatriz(981, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(981, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(981, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(981, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(981, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(981, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))
        ''**** MATRIZS 12 MESES - 24h - GRUPO A
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' From position 2 onward the hour value stays at 24 up to position 9, while the code
        ' advances one step per row, from 5011 to 5018.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(977, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        ''**** MATRIZS 18 MESES - 36h - GRUPO B
        Actualizacoes_Funcoes2.InsereModuloComMatriz(980, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(980, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(980, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(980, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(980, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(980, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))
        ''**** MATRIZS 18 MESES - 24h - GRUPO B
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(976, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub
    ''' <summary>
    ''' Repeats the layout of the routine above line for line, with the same internal codes,
    ''' positions and hours; only the first arguments change, to 684, 680, 683 and 679. The codes
    ''' are written out again rather than shared, so a change to one course's module list must be
    ''' copied into every routine that should receive it.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoManutencaoIndustrialElectromecanica()

        ''**** MATRIZS 12 MESES - 36h - GRUPO A
        Actualizacoes_Funcoes2.InsereModuloComMatriz(684, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(684, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(684, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(684, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(684, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(684, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))
        ''**** MATRIZS 12 MESES - 24h - GRUPO A
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(680, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        ''**** MATRIZS 18 MESES - 36h - GRUPO B
        Actualizacoes_Funcoes2.InsereModuloComMatriz(683, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(683, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(683, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(683, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(683, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(683, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))
        ''**** MATRIZS 18 MESES - 24h - GRUPO B
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(679, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub
    ''' <summary>
    ''' Builds the same four blocks again, for targets 722, 718, 721 and 717, with 30 calls in all.
    ''' Unlike the first routine it has no line naming the course, so the routine name is its only
    ''' label.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoGestaoDoAmbiente()

        ''**** MATRIZS 12 MESES - 36h - GRUPO A
        Actualizacoes_Funcoes2.InsereModuloComMatriz(722, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(722, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(722, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(722, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(722, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(722, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))
        ''**** MATRIZS 12 MESES - 24h - GRUPO A
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(718, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        ''**** MATRIZS 18 MESES - 36h - GRUPO B
        Actualizacoes_Funcoes2.InsereModuloComMatriz(721, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(721, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(721, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(721, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(721, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(721, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))
        ''**** MATRIZS 18 MESES - 24h - GRUPO B
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(717, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub
    ''' <summary>
    ''' Fourth copy of the four-block layout, this time for targets 1038, 1034, 1037 and 1033.
    ''' Positions restart at 1 in every block, so rows are told apart by the pair of target and
    ''' position, never by the position alone.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoConstrucaoCivilPreparacaoObrasMedicoesOrcamentos()

        ''**** MATRIZS 12 MESES - 36h - GRUPO A
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1038, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4343))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1038, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4344))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1038, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4345))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1038, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4346))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1038, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4347))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1038, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4348))
        ''**** MATRIZS 12 MESES - 24h - GRUPO A
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1034, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        ''**** MATRIZS 18 MESES - 36h - GRUPO B
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1037, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1037, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1037, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1037, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1037, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1037, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))
        ''**** MATRIZS 18 MESES - 24h - GRUPO B
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1033, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub
    ''' <summary>
    ''' Carries only the two 24h blocks (18 calls) and no 36h blocks. Target 2080 receives codes
    ''' 5010 to 5018, the run the other routines label as the 12-month set. Target 2079 receives
    ''' 5001 to 5009, which the other routines label as the 18-month set. Those labels come only
    ''' from the other routines, since no block comments appear here.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDesenho3D()
        ' Position 1 again takes 27 hours and positions 2 to 9 take 24, so the nine rows for 2080
        ' total 219 hours.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2080, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        ' From here the target switches to 2079 and the positions restart at 1, paired with codes
        ' from 5001 upward.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2079, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub

    ''' <summary>
    ''' Same 18-call shape as the routine above: 1376 takes the 5010 to 5018 run and 1375 takes the
    ''' 5001 to 5009 run. As with 2080 and 2079, the two targets differ by 1, whereas a 24h target
    ''' in the 30-call routines sits 4 below its 36h partner.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDesignDesignEquipamento()
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1376, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
        ' Second block: target 1375, positions 1 to 9, with 27 hours on the first row and 24 on
        ' the others.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Final call of the file. Once it returns the routine ends, and because none of these
        ' routines returns a value, a caller learns of a failure only through an exception.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1375, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub
End Class
