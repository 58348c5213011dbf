' Fills curriculum matrices with ordered module entries. Each entry resolves a module from its
' internal code, then passes the matrix ID, a position number and that module ID to
' Actualizacoes_Funcoes2.InsereModuloComMatriz. Most methods write two nine-entry sets, internal
' codes 5001 to 5009 and 5010 to 5018, at positions 1 to 9, with 27 as the fifth argument at
' position 1 and 24 at positions 2 to 9. Three methods find their two matrices at run time through
' Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina and a provider name, while the others write
' to fixed matrix IDs. One method calls CriaNovoModuloCurricular first and then extends two fixed
' matrices at positions 8, 9 and 10.
Imports MilaLia.Core
Imports SubSonic
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports System.Web.Mail
Imports MilaLia.Core.Ext.Extensoes
Imports MilaLia.Core.Ext.ClasseUtil
Imports System.Math

Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Resolves two matrices for course 5225 and writes a nine-module set into each. The lookup
    ''' that pairs 274 with 5 gives the matrix for codes 5010 to 5018, and the one that pairs 17
    ''' with 4 gives the matrix for codes 5001 to 5009. Only the matrix lookup receives
    ''' NomeProvider; the insert and module lookup calls are made without it.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoArtesEspetaculo(ByVal NomeProvider As String)
        ' Starts at 0 and is overwritten by each matrix lookup. The same variable carries the
        ' first matrix ID through nine inserts, then the second matrix ID through the next nine.
        Dim IDMatriz As Integer = 0

        ' The last three arguments are course 5225 with keys 274 and 5; the returned ID is passed
        ' as is to the nine inserts that follow.
        IDMatriz = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5225, 274, 5)
        ' Position 1 is the only entry with 27 as the fifth argument; positions 2 to 9 use 24.
        ' Each module ID is looked up again on every insert, so this block makes nine separate
        ' module lookups.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' In this block the internal code is 5009 plus the position: position 2 gives 5011 and
        ' position 9 gives 5018. Keeping that relation when editing lines each code up with its
        ' slot.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' Same course, keys 17 and 4. This second matrix is written only after all nine inserts
        ' into the first matrix have been issued.
        IDMatriz = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5225, 17, 4)
        ' Here the code is 5000 plus the position, so position 1 gives 5001 and position 7 gives
        ' 5007. The 27-then-24 pattern of the fifth argument repeats exactly.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub

    ''' <summary>
    ''' Same two-matrix routine as the method above, with course 5187 in both lookups. The key pairs
    ''' 274/5 and 17/4, the codes, the positions and the fifth arguments match it entry for entry.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoEletrotecnia(ByVal NomeProvider As String)
        Dim IDMatriz As Integer = 0

        ' Matrix that receives codes 5010 to 5018, found by course 5187 with keys 274 and 5.
        IDMatriz = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5187, 274, 5)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' Reassigning IDMatriz here ends all writes to the first matrix. From this point the 5001
        ' to 5009 set goes to the matrix found with keys 17 and 4.
        IDMatriz = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5187, 17, 4)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub


    ''' <summary>
    ''' Third copy of the provider-driven routine, this time for course 5238. Only the course number
    ''' differs from the two methods above, so a change to the module set has to be repeated in all
    ''' three.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoComunicacaoMarketing(ByVal NomeProvider As String)
        Dim IDMatriz As Integer = 0

        ' Keys 274 and 5 again pair with the 5010 to 5018 set, as they do for courses 5225 and
        ' 5187.
        IDMatriz = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5238, 274, 5)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' Keys 17 and 4 pair with codes 5001 to 5009 here as well; position 5, for example, maps
        ' to code 5005 with 24 as the fifth argument.
        IDMatriz = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5238, 17, 4)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub

    ''' <summary>
    ''' Creates a module through CriaNovoModuloCurricular, then gives matrices 2308 and 2328 entries
    ''' at positions 8, 9 and 10. Unlike the other methods, the fifth argument is 0 for every
    ''' insert. The three module IDs are looked up once into locals and reused for both matrices.
    ''' </summary>
    Public Shared Sub CriaModulosDisciplinaFisicaDoSom()
        ' Arguments are 10, the text "10", the label "Módulo 10", 0 and internal code 5565. That
        ' code is the one later passed to DaIDModuloPeloCodigoInterno, so this call stays ahead of
        ' that lookup in case it is what makes code 5565 resolvable.
        CriaNovoModuloCurricular(10, "10", "Módulo 10", 0, 5565)

        Dim IDModulo10 As Integer
        ' Positions here follow no fixed offset: 8 maps to code 5191, 9 to 5192 and 10 to 5565.
        Dim IDModulo8 As Integer = Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191)
        Dim IDModulo9 As Integer = Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192)
        ' Resolved last, after the create call, and assigned apart from its declaration. Each of
        ' the three IDs then serves both matrices, so every code is looked up once instead of
        ' twice.
        IDModulo10 = Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5565)

        ' Matrix 2308 is a fixed ID rather than a lookup result and receives the three modules in
        ' ascending position order.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2308, 8, "", "", 0, 1, IDModulo8)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2308, 9, "", "", 0, 1, IDModulo9)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2308, 10, "", "", 0, 1, IDModulo10)

        ' Matrix 2328 receives the same three module IDs at the same positions, each with 0 as the
        ' fifth argument. Both matrices end up with the same entries for positions 8 to 10.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2328, 8, "", "", 0, 1, IDModulo8)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2328, 9, "", "", 0, 1, IDModulo9)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2328, 10, "", "", 0, 1, IDModulo10)

    End Sub

    ''' <summary>
    ''' Writes the two standard nine-module sets to fixed matrices 2040 and 2039 instead of looking
    ''' them up, so it takes no provider name.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoAudiovisuais()
        ' The higher ID of the pair, 2040, gets codes 5010 to 5018. The same holds for every fixed
        ' pair below: the higher ID always takes the 5010 set.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2040, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' Matrix 2039 gets codes 5001 to 5009. For example, position 6 maps to 5006 with 24 as the
        ' fifth argument.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2039, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Same fixed-ID pattern as the audiovisual method, with matrices 2120 and 2119 and no
    ''' parameters.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoMuseografiaGestaoPatrimonial()
        ' 2120 receives the 5010 to 5018 set; position 1 carries 27 and code 5010, and the rest
        ' carry 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2120, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' 2119 receives the 5001 to 5009 set in position order, ending with position 9 and code
        ' 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2119, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

    ''' <summary>
    ''' Fixed-ID routine for matrices 2100 and 2099, with the same arguments as the two methods
    ''' above apart from the matrix numbers.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoFotografia()
        ' Higher ID 2100 takes codes 5010 to 5018; position 8, for example, maps to 5017.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2100, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        ' Lower ID 2099 takes codes 5001 to 5009, again with 27 only at position 1.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(2099, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

    End Sub

    ''' <summary>
    ''' Fixed-ID routine for matrices 1414 and 1415. It writes its two blocks in the opposite order
    ''' from the methods above, but the pairing is the same: the lower ID receives 5001 to 5009 and
    ''' the higher ID 5010 to 5018.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDesignModa()

        ' 1414, the lower ID, takes the 5001 to 5009 set, starting with 27 at position 1.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1414, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

        ' 1415 takes the 5010 to 5018 set; position 3, for example, maps to 5012.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1415, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

    End Sub

    ''' <summary>
    ''' Same block order as the method above, with matrices 1335 and 1336: the lower-code set goes
    ''' first, to the lower ID.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDesignIndustrial()

        ' 1335 gets codes 5001 to 5009, with position 9 ending at 5009.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1335, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

        ' 1336 gets codes 5010 to 5018. This block ends the method, which returns nothing and does
        ' no further checks.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1336, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

    End Sub

End Class
