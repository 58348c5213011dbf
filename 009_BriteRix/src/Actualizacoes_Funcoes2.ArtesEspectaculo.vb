' Rebuilds the module lists of three curricular matrices, 2195, 2194 and 2193, and points existing
' module distributions at the rebuilt modules. For each matrix, a lookup in C_ModuloDisciplina
' checks whether the matrix is still linked to one given module id. Only when it is are all of the
' matrix's link rows deleted and a fresh ordered list inserted through InsereModuloComMatriz.
' Every offer built on the matrix is then found through C_DistribuicaoCurricular and
' M_OfertaCurricular. For each offer, M_DistribuicaoModulo rows that hold an old module id are
' rewritten to the id DaIDModulo returns for a sequence, code and name also used in the inserts.
' The three blocks run in a fixed order and each one reads the connection string of the
' "SubSonicProvider" SubSonic data service.
Option Strict Off
Option Explicit On

Imports System.Data
Imports Microsoft.VisualBasic
Imports MilaLia.Core
Imports MilaLia.Core.DAL
Imports SubSonic

Partial Public Class Actualizacoes_Funcoes2

    ''' <summary>
    ''' Takes no input and returns nothing; every id, sequence, code and name is a literal here, so
    ''' changing the curriculum means editing these literals. Each block has its own existence
    ''' check, so a matrix whose check finds no rows is left untouched while the other blocks still
    ''' run.
    ''' </summary>
    Public Shared Sub VerificaModulosTecnicoArtesEspectaculoInterpretacao()
        ' _SQLComm is reused for every statement in turn; each assignment replaces the previous
        ' text before that text is sent to GetDataSet or ExecuteSQL.
        Dim _SQLComm As String = ""
        ' _Rst holds the offer list of whichever block ran last; each block assigns it again
        ' before its loop, so no offer list carries over between matrices.
        Dim _Rst As New DataSet

        '*** TECNICO ARTES ESPECTACULO INTERPRETACAO
        _SQLComm = "SELECT PK_ModuloDisciplina FROM C_ModuloDisciplina  WHERE (FK_MatrizCurricular = 2195) AND (FK_ModuloCurricular = 4485) GROUP BY PK_ModuloDisciplina "
        ' Only Rows.Count <> 0 matters here; GROUP BY merely collapses duplicates. An empty
        ' result, meaning matrix 2195 has no row linked to module 4485, skips the delete, the
        ' inserts and the remap for this matrix. Tables(0) is read directly, so GetDataSet must
        ' return at least one table.
        If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm).Tables(0).Rows.Count <> 0 Then

            ' Deleting by matrix alone clears every link row of 2195, not just the one the check
            ' found. It must run before the inserts so that the new list replaces the old one
            ' instead of being added after it.
            _SQLComm = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = 2195) "
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)

            ' The arguments are the matrix id, the position of the module within the matrix, its
            ' display code, its name, and three further numbers passed through as written. In this
            ' block the code string always equals the sequence, 1 through 20.
            InsereModuloComMatriz(2195, 1, "1", "A Preparação da Voz do Actor", 30, 1, 0)
            InsereModuloComMatriz(2195, 2, "2", "Ligação Personagem - Corpo - Voz: a voz como consequência da personagem", 30, 1, 0)
            InsereModuloComMatriz(2195, 3, "3", "Integração da Voz na Representação", 30, 1, 0)
            InsereModuloComMatriz(2195, 4, "4", "Laboratório de Voz I, Articulação, Dicção e Entoação", 30, 1, 0)
            InsereModuloComMatriz(2195, 5, "5", "Extensão, Registos e Tipologias de Voz", 30, 1, 0)
            InsereModuloComMatriz(2195, 6, "6", "Colocação e Projecção Vocal I", 30, 1, 0)
            InsereModuloComMatriz(2195, 7, "7", "Colocação e Projecção Vocal II", 30, 1, 0)
            InsereModuloComMatriz(2195, 8, "8", "Colocação e Projecção Vocal III", 30, 1, 0)
            InsereModuloComMatriz(2195, 9, "9", "Texto e Elocução I", 30, 1, 0)
            InsereModuloComMatriz(2195, 10, "10", "Texto e Elocução II", 30, 1, 0)
            InsereModuloComMatriz(2195, 11, "11", "Texto e Elocução III", 30, 1, 0)
            InsereModuloComMatriz(2195, 12, "12", "Interpretação de Repertório", 20, 1, 0)
            InsereModuloComMatriz(2195, 13, "13", "A Voz Cantada I", 30, 1, 0)
            InsereModuloComMatriz(2195, 14, "14", "A Voz Cantada II", 30, 1, 0)
            InsereModuloComMatriz(2195, 15, "15", "Narrativa: cadência e entoação", 30, 1, 0)
            InsereModuloComMatriz(2195, 16, "16", "Laboratório de Voz II, Noções de Fonética e Estudo de Som", 30, 1, 0)
            InsereModuloComMatriz(2195, 17, "17", "Discurso Barroco: elocução e confrontação", 30, 1, 0)
            InsereModuloComMatriz(2195, 18, "18", "Discurso Teatral I: monólogo", 30, 1, 0)
            InsereModuloComMatriz(2195, 19, "19", "Discurso Teatral II: diálogo", 30, 1, 0)
            InsereModuloComMatriz(2195, 20, "20", "Repertório Musical: Ópera e Teatro Musical", 30, 1, 0)

            ' Offers are reached in two hops. C_DistribuicaoCurricular rows carry the matrix id,
            ' and M_OfertaCurricular rows point at a distribution through
            ' FK_DistribuicaoCurricular, so this query lists every offer built on matrix 2195, one
            ' row per join match.
            _SQLComm = "SELECT M_OfertaCurricular.PK_OfertaCurricular "
            _SQLComm += "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
            _SQLComm += "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = 2195) "
            ' This runs after the inserts, so DaIDModulo is called inside the loop while the
            ' rebuilt module list for 2195 is already in place.
            _Rst = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
            ' An empty offer list leaves the loop body unrun; the matrix is still rebuilt, but no
            ' M_DistribuicaoModulo row is changed.
            For Each row1 As DataRow In _Rst.Tables(0).Rows
                ' Each statement moves one offer's distribution rows from an old module id to the
                ' id DaIDModulo returns. Filtering on both FK_ModuloCurricular and
                ' FK_OfertaCurricular limits the change to this offer. The sequence, code and name
                ' passed to DaIDModulo repeat those of the InsereModuloComMatriz call for the same
                ' sequence, so editing one side means editing the other. CInt throws if
                ' PK_OfertaCurricular is DBNull.
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4485, 1, "1", "A Preparação da Voz do Actor") & " WHERE (FK_ModuloCurricular = 4485) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4486, 2, "2", "Ligação Personagem - Corpo - Voz: a voz como consequência da personagem") & " WHERE (FK_ModuloCurricular = 4486) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4487, 3, "3", "Integração da Voz na Representação") & " WHERE (FK_ModuloCurricular = 4487) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4488, 4, "4", "Laboratório de Voz I, Articulação, Dicção e Entoação") & " WHERE (FK_ModuloCurricular = 4488) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                ' Old ids 4485 to 4493 pair one-to-one with sequences 1 to 9. For example, old
                ' 4489 is sequence 5, the fifth step after 4485, and goes to the id given for code
                ' "5", "Extensão, Registos e Tipologias de Voz".
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4489, 5, "5", "Extensão, Registos e Tipologias de Voz") & " WHERE (FK_ModuloCurricular = 4489) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4490, 6, "6", "Colocação e Projecção Vocal I") & " WHERE (FK_ModuloCurricular = 4490) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4491, 7, "7", "Colocação e Projecção Vocal II") & " WHERE (FK_ModuloCurricular = 4491) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4492, 8, "8", "Colocação e Projecção Vocal III") & " WHERE (FK_ModuloCurricular = 4492) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                ' This is the last remap of the block. DaIDModulo is called again for every offer
                ' with the same arguments, so its result is recomputed on each pass of the loop.
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4493, 9, "9", "Texto e Elocução I") & " WHERE (FK_ModuloCurricular = 4493) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
            Next
        End If

        ' The block for matrix 2194 repeats the check, delete, insert and remap steps, keyed this
        ' time on module 4476. It runs whether or not the first block did.
        _SQLComm = "SELECT PK_ModuloDisciplina FROM C_ModuloDisciplina  WHERE (FK_MatrizCurricular = 2194) AND (FK_ModuloCurricular = 4476) GROUP BY PK_ModuloDisciplina "
        If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm).Tables(0).Rows.Count <> 0 Then

            ' Clears all link rows of matrix 2194 before the list below is inserted, in the same
            ' order and for the same reason as in the first block.
            _SQLComm = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = 2194) "
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)

            ' Sequences 1 to 7 use numeric codes equal to the sequence. Sequence 7, "Composição
            ' II", is the only entry of this matrix with 30 as the fifth argument instead of 27.
            InsereModuloComMatriz(2194, 1, "1", "Consciencialização Corporal", 27, 1, 0)
            InsereModuloComMatriz(2194, 2, "2", "Técnicas de Movimento I", 27, 1, 0)
            InsereModuloComMatriz(2194, 3, "3", "Análise de Movimento I", 27, 1, 0)
            InsereModuloComMatriz(2194, 4, "4", "Composição I", 27, 1, 0)
            InsereModuloComMatriz(2194, 5, "5", "Técnicas de Movimento II", 27, 1, 0)
            InsereModuloComMatriz(2194, 6, "6", "Análise de Movimento II", 27, 1, 0)
            InsereModuloComMatriz(2194, 7, "7", "Composição II", 30, 1, 0)
            ' From here on, code and sequence differ. Code "OP1" is sequence 8 and "OP12" is
            ' sequence 19, so code = "OP" & (sequence − 7). For example, sequence 13 gives "OP6",
            ' "Voz e Movimento".
            InsereModuloComMatriz(2194, 8, "OP1", "Acções Básicas", 27, 1, 0)
            InsereModuloComMatriz(2194, 9, "OP2", "Danças Antigas e Danças Populares", 27, 1, 0)
            InsereModuloComMatriz(2194, 10, "OP3", "Introdução ao Yoga. Técnicas de Ásana, Pranayma e Yoganidra", 27, 1, 0)
            InsereModuloComMatriz(2194, 11, "OP4", "Aprofundamento da prática de Yoga. Introdução às técnicas de Mantra, Puja e Dhyana", 27, 1, 0)
            InsereModuloComMatriz(2194, 12, "OP5", "Oficina de dança", 27, 1, 0)
            InsereModuloComMatriz(2194, 13, "OP6", "Voz e Movimento", 27, 1, 0)
            InsereModuloComMatriz(2194, 14, "OP7", "Outras práticas e técnicas de movimento", 27, 1, 0)
            InsereModuloComMatriz(2194, 15, "OP8", "Laboratório", 27, 1, 0)
            InsereModuloComMatriz(2194, 16, "OP9", "Aprofundamento de técnicas de máscara", 27, 1, 0)
            InsereModuloComMatriz(2194, 17, "OP10", "Aprofundamento de técnicas teatrais", 27, 1, 0)
            InsereModuloComMatriz(2194, 18, "OP11", "Técnicas de Aplicação Avançada I", 27, 1, 0)
            InsereModuloComMatriz(2194, 19, "OP12", "Técnicas de Aplicação Avançada II", 27, 1, 0)

            ' Uses the same two-hop offer lookup as the first block, filtered to matrix 2194; _Rst
            ' is overwritten with this result.
            _SQLComm = "SELECT M_OfertaCurricular.PK_OfertaCurricular "
            _SQLComm += "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
            _SQLComm += "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = 2194) "
            _Rst = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
            ' Each offer of matrix 2194 gets the nine updates below, in order, before the loop
            ' moves to the next offer.
            For Each row1 As DataRow In _Rst.Tables(0).Rows
                ' Old ids 4476 to 4484 map in order to sequences 1 to 9. Because sequences 8 and 9
                ' carry optional codes, the last two remaps use "OP1" and "OP2" instead of numeric
                ' codes.
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4476, 1, "1", "Consciencialização Corporal") & " WHERE (FK_ModuloCurricular = 4476) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)

                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4477, 2, "2", "Técnicas de Movimento I") & " WHERE (FK_ModuloCurricular = 4477) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)

                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4478, 3, "3", "Análise de Movimento I") & " WHERE (FK_ModuloCurricular = 4478) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)

                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4479, 4, "4", "Composição I") & " WHERE (FK_ModuloCurricular = 4479) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)

                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4480, 5, "5", "Técnicas de Movimento II") & " WHERE (FK_ModuloCurricular = 4480) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4481, 6, "6", "Análise de Movimento II") & " WHERE (FK_ModuloCurricular = 4481) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4482, 7, "7", "Composição II") & " WHERE (FK_ModuloCurricular = 4482) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)

                ' Old id 4483 is paired with sequence 8 and code "OP1", the same pair given to
                ' InsereModuloComMatriz for "Acções Básicas"; keeping this pairing is what makes
                ' both calls refer to the same module.
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4483, 8, "OP1", "Acções Básicas") & " WHERE (FK_ModuloCurricular = 4483) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                ' Old id 4484 goes to sequence 9, code "OP2". This is the final update for an
                ' offer of matrix 2194.
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4484, 9, "OP2", "Danças Antigas e Danças Populares") & " WHERE (FK_ModuloCurricular = 4484) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
            Next
        End If

        '* TEATRO
        _SQLComm = "SELECT PK_ModuloDisciplina FROM C_ModuloDisciplina  WHERE (FK_MatrizCurricular = 2193) AND (FK_ModuloCurricular = 4467) GROUP BY PK_ModuloDisciplina "
        ' The block for matrix 2193 is keyed on module 4467. It has the same structure as the two
        ' blocks above and is independent of their outcome.
        If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm).Tables(0).Rows.Count <> 0 Then

            ' Removes every link row of matrix 2193 so that the list below becomes the matrix's
            ' full module set.
            _SQLComm = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = 2193) "
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)

            ' In this block, every code string equals its sequence number, and every entry passes
            ' 30 as the fifth argument.
            InsereModuloComMatriz(2193, 1, "1", "Interpretação 01", 30, 1, 0)
            InsereModuloComMatriz(2193, 2, "2", "Interpretação 02", 30, 1, 0)
            InsereModuloComMatriz(2193, 3, "3", "Interpretação 03", 30, 1, 0)
            InsereModuloComMatriz(2193, 4, "4", "A Máscara", 30, 1, 0)
            InsereModuloComMatriz(2193, 5, "5", "Laboratório Teatral 05", 30, 1, 0)
            InsereModuloComMatriz(2193, 6, "6", "Interpretação 04", 30, 1, 0)
            InsereModuloComMatriz(2193, 7, "7", "Trabalho de Repertório 01", 30, 1, 0)
            InsereModuloComMatriz(2193, 8, "8", "Trabalho de Repertório 02", 30, 1, 0)
            InsereModuloComMatriz(2193, 9, "9", "Trabalho de Repertório 03", 30, 1, 0)
            InsereModuloComMatriz(2193, 10, "10", "Teoria e Prática Teatral 01", 30, 1, 0)
            InsereModuloComMatriz(2193, 11, "11", "Teoria e Prática Teatral 02", 30, 1, 0)
            InsereModuloComMatriz(2193, 12, "12", "Teoria e Prática Teatral 03", 30, 1, 0)
            InsereModuloComMatriz(2193, 13, "13", "Teoria e Prática Teatral 04", 30, 1, 0)
            InsereModuloComMatriz(2193, 14, "14", "Caracterização", 30, 1, 0)
            InsereModuloComMatriz(2193, 15, "15", "Laboratório Teatral 01", 30, 1, 0)
            InsereModuloComMatriz(2193, 18, "18", "Laboratório Teatral 04", 30, 1, 0)
            InsereModuloComMatriz(2193, 19, "19", "Consciência do corpo extra-quotidiano", 30, 1, 0)
            InsereModuloComMatriz(2193, 20, "20", "Teatro Físico 01", 30, 1, 0)
            InsereModuloComMatriz(2193, 21, "21", "Teatro Físico 02", 30, 1, 0)
            InsereModuloComMatriz(2193, 22, "22", "Cinema e Video 01", 30, 1, 0)
            InsereModuloComMatriz(2193, 23, "23", "Cinema e Video 02", 30, 1, 0)
            InsereModuloComMatriz(2193, 24, "24", "Teatro de Rua", 30, 1, 0)
            InsereModuloComMatriz(2193, 25, "25", "Produção 01", 30, 1, 0)
            InsereModuloComMatriz(2193, 26, "26", "Produção 02", 30, 1, 0)
            InsereModuloComMatriz(2193, 27, "27", "Produção 03", 30, 1, 0)
            InsereModuloComMatriz(2193, 28, "28", "Métodos de Stanislavsky, Lee Strasberg e Michael Tchekov", 30, 1, 0)
            InsereModuloComMatriz(2193, 29, "29", "Ferramentas psico-físicas", 30, 1, 0)
            InsereModuloComMatriz(2193, 30, "30", "A Verdade do Jogo", 30, 1, 0)
            InsereModuloComMatriz(2193, 31, "31", "Interacção. Cumplicidades. Conflito", 30, 1, 0)
            InsereModuloComMatriz(2193, 32, "32", "Método de Dramaturgia Técnica", 30, 1, 0)
            InsereModuloComMatriz(2193, 33, "33", "Aplicação prática dos métodos de abordagem", 30, 1, 0)
            InsereModuloComMatriz(2193, 34, "34", "Clown", 30, 1, 0)
            InsereModuloComMatriz(2193, 35, "35", "Auto-Curso", 30, 1, 0)
            InsereModuloComMatriz(2193, 36, "36", "Cinema e TV", 30, 1, 0)

            ' Lists the offers of matrix 2193 through the same join used in the other blocks,
            ' replacing the previous contents of _Rst.
            _SQLComm = "SELECT M_OfertaCurricular.PK_OfertaCurricular "
            _SQLComm += "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
            _SQLComm += "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = 2193) "
            _Rst = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
            ' Every row returned for matrix 2193 drives the nine updates below. Nothing is updated
            ' when the matrix has no offers.
            For Each row1 As DataRow In _Rst.Tables(0).Rows
                ' Old ids 4467 to 4475 map to sequences 1 to 9. For example, old 4470 is three
                ' steps past 4467, so it is sequence 4, and it becomes the id DaIDModulo gives for
                ' code "4", "A Máscara", the same triple inserted for 2193 above.
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4467, 1, "1", "Interpretação 01") & " WHERE (FK_ModuloCurricular = 4467) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4468, 2, "2", "Interpretação 02") & " WHERE (FK_ModuloCurricular = 4468) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4469, 3, "3", "Interpretação 03") & " WHERE (FK_ModuloCurricular = 4469) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4470, 4, "4", "A Máscara") & " WHERE (FK_ModuloCurricular = 4470) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4471, 5, "5", "Laboratório Teatral 05") & " WHERE (FK_ModuloCurricular = 4471) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4472, 6, "6", "Interpretação 04") & " WHERE (FK_ModuloCurricular = 4472) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4473, 7, "7", "Trabalho de Repertório 01") & " WHERE (FK_ModuloCurricular = 4473) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4474, 8, "8", "Trabalho de Repertório 02") & " WHERE (FK_ModuloCurricular = 4474) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
                ' Old 4475 moves to sequence 9, "Trabalho de Repertório 03", for this offer. After
                ' this update the loop repeats all nine statements for the next offer of matrix
                ' 2193.
                _SQLComm = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModulo(4475, 9, "9", "Trabalho de Repertório 03") & " WHERE (FK_ModuloCurricular = 4475) AND (FK_OfertaCurricular = " & CInt(row1!PK_OfertaCurricular) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _SQLComm)
            Next
        End If
    End Sub

End Class
