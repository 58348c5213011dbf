' Links modules to course matrices through InsereModuloComMatriz, using hard-coded numbers
' throughout. The three technical-course methods each pair four first-argument values with the
' same four runs of internal codes: 4337–4342, 4343–4348, 5001–5009 and 5010–5018. They turn each
' code into an ID through DaIDModuloPeloCodigoInterno at the point of the call. The two music
' methods share nine internal codes, 5184–5192.
' VerificaModulosFaltamCursoInstrumentistaSoproPercursao first passes these codes to
' CriaNovoModuloCurricular and then looks them up, while
' VerificaModulosFaltamCursoInstrumentistaCordasTeclas only looks them up, so it relies on those
' codes already resolving.
Imports BriteRix.Actualizacoes_Funcoes2

Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Every row passes two empty strings and 1 as the sixth argument. The second argument numbers
    ''' the rows of each first-argument group from 1 upward. The last argument is the ID that
    ''' DaIDModuloPeloCodigoInterno returns for the matching internal code. The lookup is repeated
    ''' inside each call rather than cached, so each of the 30 rows does its own lookup.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoVitrinismo()
        ' Group 453 takes codes 4343–4348 at positions 1–6, each with 36 as the fifth argument, so
        ' the group's fifth arguments add to 6 × 36 = 216.
        InsereModuloComMatriz(453, 1, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4343))
        InsereModuloComMatriz(453, 2, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4344))
        InsereModuloComMatriz(453, 3, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4345))
        InsereModuloComMatriz(453, 4, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4346))
        InsereModuloComMatriz(453, 5, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4347))
        InsereModuloComMatriz(453, 6, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4348))
        ' Group 449 takes codes 5010–5018. Only position 1 carries 27, and positions 2–9 carry 24,
        ' so the fifth arguments add to 27 + 8 × 24 = 219.
        InsereModuloComMatriz(449, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        InsereModuloComMatriz(449, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        InsereModuloComMatriz(449, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        InsereModuloComMatriz(449, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        InsereModuloComMatriz(449, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        InsereModuloComMatriz(449, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        InsereModuloComMatriz(449, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        InsereModuloComMatriz(449, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        InsereModuloComMatriz(449, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))
        ' Group 452 has the same shape as 453, six rows of 36, but uses the lower code run
        ' 4337–4342. Position n maps to code 4336 + n, so position 4 uses 4340.
        InsereModuloComMatriz(452, 1, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4337))
        InsereModuloComMatriz(452, 2, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4338))
        InsereModuloComMatriz(452, 3, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4339))
        InsereModuloComMatriz(452, 4, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4340))
        InsereModuloComMatriz(452, 5, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4341))
        InsereModuloComMatriz(452, 6, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4342))
        ' Group 448 repeats the 27-then-24 pattern of 449 with codes 5001–5009. Position n uses
        ' code 5000 + n, so position 9 uses 5009.
        InsereModuloComMatriz(448, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        InsereModuloComMatriz(448, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        InsereModuloComMatriz(448, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        InsereModuloComMatriz(448, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        InsereModuloComMatriz(448, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        InsereModuloComMatriz(448, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        InsereModuloComMatriz(448, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        InsereModuloComMatriz(448, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        InsereModuloComMatriz(448, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Uses the same four code runs and fifth-argument values as
    ''' VerificaModulosFaltamCursoTecnicoVitrinismo, listed in a different order and attached to
    ''' first arguments 813, 814, 817 and 818. Each row differs from its counterpart there only in
    ''' the first argument.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoCeramicaArtistica()

        ' 814 corresponds to 449: codes 5010–5018, with 27 at position 1 and 24 after it.
        InsereModuloComMatriz(814, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        InsereModuloComMatriz(814, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        InsereModuloComMatriz(814, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        InsereModuloComMatriz(814, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        InsereModuloComMatriz(814, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        InsereModuloComMatriz(814, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        InsereModuloComMatriz(814, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        InsereModuloComMatriz(814, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        InsereModuloComMatriz(814, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))
        ' 813 corresponds to 448: position n uses code 5000 + n.
        InsereModuloComMatriz(813, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        InsereModuloComMatriz(813, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        InsereModuloComMatriz(813, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        InsereModuloComMatriz(813, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        InsereModuloComMatriz(813, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        InsereModuloComMatriz(813, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        InsereModuloComMatriz(813, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        InsereModuloComMatriz(813, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        InsereModuloComMatriz(813, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))
        ' 818 takes the 4343–4348 run, six rows of 36 each.
        InsereModuloComMatriz(818, 1, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4343))
        InsereModuloComMatriz(818, 2, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4344))
        InsereModuloComMatriz(818, 3, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4345))
        InsereModuloComMatriz(818, 4, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4346))
        InsereModuloComMatriz(818, 5, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4347))
        InsereModuloComMatriz(818, 6, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4348))
        ' 817 takes 4337–4342, matching 452. Swapping the code runs of 817 and 818 would attach
        ' each group to the other's set of modules.
        InsereModuloComMatriz(817, 1, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4337))
        InsereModuloComMatriz(817, 2, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4338))
        InsereModuloComMatriz(817, 3, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4339))
        InsereModuloComMatriz(817, 4, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4340))
        InsereModuloComMatriz(817, 5, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4341))
        InsereModuloComMatriz(817, 6, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4342))

    End Sub

    ''' <summary>
    ''' A third copy of the same table, keyed by 468, 469, 472 and 473. First arguments that are one
    ''' apart (468/469, 472/473) share a shape but use different code runs.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoElectricistaNaval()
        ' 469 uses the upper run 5010–5018, where position n maps to code 5009 + n, so position 3
        ' uses 5012.
        InsereModuloComMatriz(469, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5010))
        InsereModuloComMatriz(469, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5011))
        InsereModuloComMatriz(469, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5012))
        InsereModuloComMatriz(469, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5013))
        InsereModuloComMatriz(469, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5014))
        InsereModuloComMatriz(469, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5015))
        InsereModuloComMatriz(469, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5016))
        InsereModuloComMatriz(469, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5017))
        InsereModuloComMatriz(469, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5018))
        ' 468 uses the lower run 5001–5009 with the same 27/24 split.
        InsereModuloComMatriz(468, 1, "", "", 27, 1, DaIDModuloPeloCodigoInterno(5001))
        InsereModuloComMatriz(468, 2, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5002))
        InsereModuloComMatriz(468, 3, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5003))
        InsereModuloComMatriz(468, 4, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5004))
        InsereModuloComMatriz(468, 5, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5005))
        InsereModuloComMatriz(468, 6, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5006))
        InsereModuloComMatriz(468, 7, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5007))
        InsereModuloComMatriz(468, 8, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5008))
        InsereModuloComMatriz(468, 9, "", "", 24, 1, DaIDModuloPeloCodigoInterno(5009))
        ' 473 carries the 4343–4348 run at 36 per row.
        InsereModuloComMatriz(473, 1, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4343))
        InsereModuloComMatriz(473, 2, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4344))
        InsereModuloComMatriz(473, 3, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4345))
        InsereModuloComMatriz(473, 4, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4346))
        InsereModuloComMatriz(473, 5, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4347))
        InsereModuloComMatriz(473, 6, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4348))
        ' 472 carries 4337–4342 at 36 per row; these six rows close out the method's 30 calls.
        InsereModuloComMatriz(472, 1, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4337))
        InsereModuloComMatriz(472, 2, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4338))
        InsereModuloComMatriz(472, 3, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4339))
        InsereModuloComMatriz(472, 4, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4340))
        InsereModuloComMatriz(472, 5, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4341))
        InsereModuloComMatriz(472, 6, "", "", 36, 1, DaIDModuloPeloCodigoInterno(4342))
    End Sub


    ''' <summary>
    ''' Unlike the technical methods, this one passes its module codes to CriaNovoModuloCurricular
    ''' before linking them, and it passes 0 as the fifth argument throughout. The creation calls
    ''' come first because the IDs read into locals below are looked up by the very codes passed to
    ''' those calls.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoInstrumentistaSoproPercursao()

        ' Each call passes the position as a number and as text, a label built from it, 0, and an
        ' internal code equal to 5183 + position. So position 1 uses 5184 and position 9 uses
        ' 5192.
        CriaNovoModuloCurricular(1, "1", "Módulo 1", 0, 5184)
        CriaNovoModuloCurricular(2, "2", "Módulo 2", 0, 5185)
        CriaNovoModuloCurricular(3, "3", "Módulo 3", 0, 5186)
        CriaNovoModuloCurricular(4, "4", "Módulo 4", 0, 5187)
        CriaNovoModuloCurricular(5, "5", "Módulo 5", 0, 5188)
        CriaNovoModuloCurricular(6, "6", "Módulo 6", 0, 5189)
        CriaNovoModuloCurricular(7, "7", "Módulo 7", 0, 5190)
        CriaNovoModuloCurricular(8, "8", "Módulo 8", 0, 5191)
        CriaNovoModuloCurricular(9, "9", "Módulo 9", 0, 5192)


        ' The IDs are resolved once into locals and reused by every instrument group, so all six
        ' groups share the same nine module IDs without a lookup per row.
        Dim idModuloEsc1 As Integer = DaIDModuloPeloCodigoInterno(5184)
        Dim idModuloEsc2 As Integer = DaIDModuloPeloCodigoInterno(5185)
        Dim idModuloEsc3 As Integer = DaIDModuloPeloCodigoInterno(5186)
        Dim idModuloEsc4 As Integer = DaIDModuloPeloCodigoInterno(5187)
        Dim idModuloEsc5 As Integer = DaIDModuloPeloCodigoInterno(5188)
        Dim idModuloEsc6 As Integer = DaIDModuloPeloCodigoInterno(5189)
        Dim idModuloEsc7 As Integer = DaIDModuloPeloCodigoInterno(5190)
        Dim idModuloEsc8 As Integer = DaIDModuloPeloCodigoInterno(5191)
        ' The lookup results are not checked; whatever DaIDModuloPeloCodigoInterno returns for a
        ' code is passed on unchanged to every row that uses it.
        Dim idModuloEsc9 As Integer = DaIDModuloPeloCodigoInterno(5192)

        ' corneteFlauta 
        InsereModuloComMatriz(2308, 1, "", "", 0, 1, idModuloEsc1)
        ' Every group pairs position n with idModuloEscn, keeping the matrix position and the
        ' module code order aligned.
        InsereModuloComMatriz(2308, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2308, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2308, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2308, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2308, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2308, 7, "", "", 0, 1, idModuloEsc7)
        ' saxofone
        InsereModuloComMatriz(2309, 1, "", "", 0, 1, idModuloEsc1)
        ' 2309 takes positions 1–7, like 2308.
        InsereModuloComMatriz(2309, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2309, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2309, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2309, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2309, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2309, 7, "", "", 0, 1, idModuloEsc7)

        ' bateria
        InsereModuloComMatriz(2310, 1, "", "", 0, 1, idModuloEsc1)
        ' 2310 also stops at position 7.
        InsereModuloComMatriz(2310, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2310, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2310, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2310, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2310, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2310, 7, "", "", 0, 1, idModuloEsc7)

        ' pratica bandas
        InsereModuloComMatriz(2311, 1, "", "", 0, 1, idModuloEsc1)
        ' 2311 is the only group in this method that goes on to positions 8 and 9.
        InsereModuloComMatriz(2311, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2311, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2311, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2311, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2311, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2311, 7, "", "", 0, 1, idModuloEsc7)

        ' These two rows are the only uses of idModuloEsc8 and idModuloEsc9 in this method.
        ' Without them, codes 5191 and 5192 would be passed to CriaNovoModuloCurricular but linked
        ' nowhere here.
        InsereModuloComMatriz(2311, 8, "", "", 0, 1, idModuloEsc8)
        InsereModuloComMatriz(2311, 9, "", "", 0, 1, idModuloEsc9)

        ' trompete
        InsereModuloComMatriz(2307, 1, "", "", 0, 1, idModuloEsc1)
        ' 2307 covers positions 1–7, like the other single-instrument groups.
        InsereModuloComMatriz(2307, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2307, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2307, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2307, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2307, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2307, 7, "", "", 0, 1, idModuloEsc7)

        ' trombone
        InsereModuloComMatriz(2312, 1, "", "", 0, 1, idModuloEsc1)
        ' 2312 closes the method, bringing the total to 5 × 7 + 9 = 44 link calls.
        InsereModuloComMatriz(2312, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2312, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2312, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2312, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2312, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2312, 7, "", "", 0, 1, idModuloEsc7)


    End Sub

    ''' <summary>
    ''' Links six more groups (2327–2332) to the same nine modules but never calls
    ''' CriaNovoModuloCurricular. Codes 5184–5192 must therefore already resolve when it runs, as
    ''' they do once VerificaModulosFaltamCursoInstrumentistaSoproPercursao has passed them to
    ''' CriaNovoModuloCurricular.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoInstrumentistaCordasTeclas()

        ' The lookups are the same as in the other music method. Keeping them in locals means nine
        ' lookups instead of one for each of the 44 rows below.
        Dim idModuloEsc1 As Integer = DaIDModuloPeloCodigoInterno(5184)
        Dim idModuloEsc2 As Integer = DaIDModuloPeloCodigoInterno(5185)
        Dim idModuloEsc3 As Integer = DaIDModuloPeloCodigoInterno(5186)
        Dim idModuloEsc4 As Integer = DaIDModuloPeloCodigoInterno(5187)
        Dim idModuloEsc5 As Integer = DaIDModuloPeloCodigoInterno(5188)
        Dim idModuloEsc6 As Integer = DaIDModuloPeloCodigoInterno(5189)
        Dim idModuloEsc7 As Integer = DaIDModuloPeloCodigoInterno(5190)
        Dim idModuloEsc8 As Integer = DaIDModuloPeloCodigoInterno(5191)
        Dim idModuloEsc9 As Integer = DaIDModuloPeloCodigoInterno(5192)

        'PIANO
        InsereModuloComMatriz(2328, 1, "", "", 0, 1, idModuloEsc1)
        ' Every group here passes 0 as the fifth argument, unlike the 36, 27 and 24 used by the
        ' technical courses.
        InsereModuloComMatriz(2328, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2328, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2328, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2328, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2328, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2328, 7, "", "", 0, 1, idModuloEsc7)

        'FLAUTA BARROCA
        InsereModuloComMatriz(2329, 1, "", "", 0, 1, idModuloEsc1)
        ' 2329 runs positions 1–7.
        InsereModuloComMatriz(2329, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2329, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2329, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2329, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2329, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2329, 7, "", "", 0, 1, idModuloEsc7)

        'VIOLA
        InsereModuloComMatriz(2330, 1, "", "", 0, 1, idModuloEsc1)
        ' 2330 runs positions 1–7 as well.
        InsereModuloComMatriz(2330, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2330, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2330, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2330, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2330, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2330, 7, "", "", 0, 1, idModuloEsc7)

        'PRATICA DE ORQUESTRA
        InsereModuloComMatriz(2331, 1, "", "", 0, 1, idModuloEsc1)
        ' 2331 is the one group that goes on to positions 8 and 9, in the same way as 2311 in the
        ' other music method.
        InsereModuloComMatriz(2331, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2331, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2331, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2331, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2331, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2331, 7, "", "", 0, 1, idModuloEsc7)
        ' These last two rows of 2331 are the only uses of idModuloEsc8 and idModuloEsc9 in this
        ' method.
        InsereModuloComMatriz(2331, 8, "", "", 0, 1, idModuloEsc8)
        InsereModuloComMatriz(2331, 9, "", "", 0, 1, idModuloEsc9)

        'GUITARRA ACUSTICA
        InsereModuloComMatriz(2327, 1, "", "", 0, 1, idModuloEsc1)
        ' 2327 has the lowest first-argument value in the method but is listed fifth; it covers
        ' positions 1–7.
        InsereModuloComMatriz(2327, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2327, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2327, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2327, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2327, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2327, 7, "", "", 0, 1, idModuloEsc7)

        'BAIXO ELECTRICO
        InsereModuloComMatriz(2332, 1, "", "", 0, 1, idModuloEsc1)
        ' 2332 is the last group and ends the method after 5 × 7 + 9 = 44 link calls.
        InsereModuloComMatriz(2332, 2, "", "", 0, 1, idModuloEsc2)
        InsereModuloComMatriz(2332, 3, "", "", 0, 1, idModuloEsc3)
        InsereModuloComMatriz(2332, 4, "", "", 0, 1, idModuloEsc4)
        InsereModuloComMatriz(2332, 5, "", "", 0, 1, idModuloEsc5)
        InsereModuloComMatriz(2332, 6, "", "", 0, 1, idModuloEsc6)
        InsereModuloComMatriz(2332, 7, "", "", 0, 1, idModuloEsc7)


    End Sub

End Class
