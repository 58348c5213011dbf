' Copies and reshapes curriculum structure by building SQL text and running it on the SubSonic
' provider's default connection. VerificaCursoSemEstrutura gives a course that has no matrix rows
' a copy of another course's matrix rows, along with each row's module links and distribution
' rows. For one specific target course it then rebuilds the module links of three fixed matrices
' through CriaNovoModulo, which finds or creates a module and links it to a matrix. The other
' routines first check one marker row and make their changes only while that row still holds its
' earlier value.
Imports System.Data.SqlClient

Imports SubSonic
Imports MilaLia.Core.Ext
Imports MilaLia.Core
Imports ServiceStack.Text
Imports MilaLia.Core.CacheManager
Imports System.Web


Partial Public Class Actualizacoes_Funcoes2

    ''' <summary>
    ''' Acts only when IDNovoCurso has no C_MatrizCurricular rows, so a course that already has a
    ''' structure is never touched. If IDCursoCopiar has no rows, the loop copies nothing but the
    ''' Select Case below still runs.
    ''' </summary>
    Public Shared Sub VerificaCursoSemEstrutura(IDNovoCurso As Integer, IDCursoCopiar As Integer)


        Dim DS As New DataSet


        ' Existence check only; the selected key is not used beyond counting rows.
        Dim sSQL = "SELECT PK_MatrizCurricular "
        sSQL &= "FROM C_MatrizCurricular "
        sSQL &= "WHERE (FK_Curso = " & IDNovoCurso & ") "
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

        If DS.Tables(0).Rows.Count = 0 Then


            ' All columns of the source rows are loaded, but only PK_MatrizCurricular is read from
            ' them; the INSERT below copies the other columns in SQL.
            sSQL = "SELECT * "
            sSQL &= "FROM C_MatrizCurricular "
            sSQL &= "WHERE (FK_Curso = " & IDCursoCopiar & ") "
            DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

            Dim ID As Integer

            ' Each source row yields one new matrix row, and that row's children are copied under
            ' it, so the matrix insert has to come before the two child inserts that need its key.
            For Each drSource As DataRow In DS.Tables(0).Rows


                sSQL = "INSERT INTO C_MatrizCurricular "
                ' The new row's key is returned by the insert itself.
                sSQL &= "OUTPUT INSERTED.PK_MatrizCurricular AS Ultimo "
                ' FK_Curso is replaced by the new course id and every other column, including the
                ' Created/Modified audit values, is copied unchanged from the source row.
                sSQL &= "SELECT " & IDNovoCurso & " AS FK_Curso, Ordem, CargaHorariaTotal, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_ComponenteFormacao, TemAvaliacaoExterna, FK_TipoAvaliacao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy "
                sSQL &= "FROM C_MatrizCurricular "
                sSQL &= "WHERE (PK_MatrizCurricular = " & CInt(drSource("PK_MatrizCurricular")) & ")"

                ' Reset for each row so that a stale key from the previous iteration can never be
                ' used.
                ID = 0
                Dim DSAux As DataSet
                DSAux = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
                ' If the insert returns no key, the whole method stops at this point. Rows copied
                ' in earlier iterations stay, later source rows are not copied, and the Select
                ' Case adjustment is skipped.
                If DSAux.Tables(0).Rows.Count = 0 Then Exit Sub

                ' Reads the first column of the OUTPUT result, the Ultimo alias, which is the new
                ' matrix row's key.
                ID = CInt(DSAux.Tables(0).Rows(0)(0))

                ' Duplicates every module link of the source matrix row, pointing the copies at
                ' the new row. The module rows themselves are shared, not copied.
                sSQL = "INSERT INTO C_ModuloDisciplina "
                sSQL &= "SELECT FK_ModuloCurricular, " & ID & " AS FK_MatrizCurricular, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy "
                sSQL &= "FROM C_ModuloDisciplina "
                sSQL &= "WHERE (FK_MatrizCurricular = " & CInt(drSource("PK_MatrizCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)


                ' Copies the distribution rows the same way, keeping Ano, Ordem,
                ' CargaHorariaMaxima and FK_Escola and swapping only the matrix key.
                sSQL = "INSERT INTO C_DistribuicaoCurricular "
                sSQL &= "SELECT " & ID & " AS FK_MatrizCurricular, Ano, Ordem, CargaHorariaMaxima, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy "
                sSQL &= "FROM C_DistribuicaoCurricular "
                sSQL &= "WHERE (FK_MatrizCurricular = " & CInt(drSource("PK_MatrizCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

            Next



            ' Only target course 5211 gets extra work; any other id ends after the copy. The
            ' matrix keys used below are fixed literals, not the keys just returned by the
            ' inserts.
            Select Case IDNovoCurso

                Case 5211 'Curso Profissional de Técnico de Desenvolvimento de Aplicações Informáticas 2016

                    'Apagar os módulos a seguir
                    sSQL = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = 2203) "
                    ' Existing links are removed first so that, after the calls below, the matrix
                    ' holds only the links CriaNovoModulo adds.
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

                    ' Example: this call looks for a module with Numero 1, Codigo "1", this
                    ' Designacao and 33 hours, creates it with NaoEditavel 1 if none matches, and
                    ' links its key to matrix 2203.
                    CriaNovoModulo(1, "1", "Folha de Cálculo", 33, 1, 2203)
                    CriaNovoModulo(2, "2", "Gestão de Base de Dados", 33, 1, 2203)
                    CriaNovoModulo(3, "3", "Criação de Páginas Web", 33, 1, 2203)
                    CriaNovoModulo(4, "A1", "Sistema Operativo Linux", 33, 1, 2203)
                    CriaNovoModulo(5, "A2", "Aquisição e Tratamento de Imagem Estática", 33, 1, 2203)
                    CriaNovoModulo(6, "A3", "Aquisição e Tratamento de Imagem Vectorial", 33, 1, 2203)

                    'Curso Profissional Técnico de Física e Química Laboratorial 2016

                    'Apagar os módulos a seguir
                    sSQL = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = 2205) "
                    ' Same delete-then-rebuild pattern for matrix 2205, whose module hours vary
                    ' per module instead of being one shared value.
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

                    CriaNovoModulo(1, "F1", "Forças e Movimentos", 21, 1, 2205)
                    CriaNovoModulo(2, "E1.F1", "Estática", 9, 1, 2205)
                    CriaNovoModulo(3, "E2.F1", "Trabalho e Energia", 6, 1, 2205)
                    CriaNovoModulo(4, "E3.F1", "Máquinas Simples", 24, 1, 2205)
                    CriaNovoModulo(5, "F2", "Hidrostática e Hidrodinâmica", 21, 1, 2205)
                    CriaNovoModulo(6, "F3", "Luz e Fontes de Luz", 12, 1, 2205)
                    CriaNovoModulo(7, "E1.F3", "Óptica Geométrica", 18, 1, 2205)
                    CriaNovoModulo(8, "E2.F3", "Óptica Ondulatória e Óptica Quântica", 9, 1, 2205)
                    CriaNovoModulo(9, "F4", "Circuitos Eléctricos", 18, 1, 2205)
                    CriaNovoModulo(10, "E.F4", "Circuitos Eléctricos de Corrente Alternada", 36, 1, 2205)
                    CriaNovoModulo(11, "F5", "Termodinâmica", 21, 1, 2205)
                    CriaNovoModulo(12, "F6", "Som", 18, 1, 2205)
                    CriaNovoModulo(13, "E.F6", "Som e Música", 12, 1, 2205)

                    ' Numbering carries on from 14 in the same matrix, so Numero stays unique
                    ' within matrix 2205 across both code families.
                    CriaNovoModulo(14, "Q1", "Estrutura Atómica. Tabela Periódica. Ligação Química", 18, 1, 2205)
                    CriaNovoModulo(15, "E.Q1", "Modelo Quântico para o Átomo", 9, 1, 2205)
                    CriaNovoModulo(16, "Q2", "Soluções", 18, 1, 2205)
                    CriaNovoModulo(17, "E.Q2", "Colóides e Suspensões", 6, 1, 2205)
                    CriaNovoModulo(18, "Q3", "Reacções Químicas. Equilíbrio Químico Homogéneo", 18, 1, 2205)
                    CriaNovoModulo(19, "E.Q3", "Equilíbrio Químico Heterogéneo", 6, 1, 2205)
                    CriaNovoModulo(20, "Q4", "Equilíbrio de Ácido-base", 18, 1, 2205)
                    CriaNovoModulo(21, "E.Q4", "Titulações Ácido-base", 6, 1, 2205)
                    CriaNovoModulo(22, "Q5", "Equilíbrio de Oxidação-redução", 18, 1, 2205)
                    CriaNovoModulo(23, "E.Q5", "Electroquímica", 12, 1, 2205)
                    CriaNovoModulo(24, "Q6", "Estado Físico das Substâncias e Interacções Moleculares. Estado Gasoso.", 18, 1, 2205)
                    CriaNovoModulo(25, "Q7", "Compostos Orgânicos. Reacções Químicas", 18, 1, 2205)
                    CriaNovoModulo(26, "E1.Q7", "Polímeros e Materiais Poliméricos", 9, 1, 2205)
                    CriaNovoModulo(27, "E2.Q7", "Ligas Metálicas, Materiais Cerâmicos e Compósitos", 9, 1, 2205)

                    'Curso Profissional Técnico de Laboratório de Análises Químicas 2016

                    'Apagar os módulos a seguir
                    sSQL = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = 2209) "
                    ' Third delete-then-rebuild, for matrix 2209, using plain numeric codes that
                    ' equal the Numero.
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

                    CriaNovoModulo(1, "1", "Introdução ao Trabalho Laboratorial", 30, 1, 2209)
                    CriaNovoModulo(2, "2", "Operações Unitárias no Laboratório", 36, 1, 2209)
                    CriaNovoModulo(3, "3", "Preparação de Soluções", 36, 1, 2209)
                    CriaNovoModulo(4, "4", "Análise Quantitativa", 20, 1, 2209)
                    CriaNovoModulo(5, "5", "Volumetria Ácido-base I", 36, 1, 2209)
                    CriaNovoModulo(6, "6", "Volumetria Ácido-base II", 36, 1, 2209)
                    CriaNovoModulo(7, "7", "Volumetria de Precipitação", 36, 1, 2209)
                    CriaNovoModulo(8, "8", "Volumetria de Complexação", 30, 1, 2209)
                    CriaNovoModulo(9, "9", "Volumetria Redox I", 30, 1, 2209)
                    CriaNovoModulo(10, "10", "Volumetria Redox II", 30, 1, 2209)
                    CriaNovoModulo(11, "11", "Análise Gravimétrica", 36, 1, 2209)
                    CriaNovoModulo(12, "12", "Potenciometria", 20, 1, 2209)
                    CriaNovoModulo(13, "13", "Métodos Ópticos", 36, 1, 2209)
                    CriaNovoModulo(14, "14", "Métodos Cromatográficos", 22, 1, 2209)
                    CriaNovoModulo(15, "15", "Análise de Substâncias", 36, 1, 2209)

            End Select

        End If


    End Sub


    ''' <summary>
    ''' Returns the key of the matching or newly inserted module, or 0 on any exception. IDMatriz 0
    ''' creates or finds the module without linking it.
    ''' </summary>
    Public Shared Function CriaNovoModulo(Numero As Integer, Codigo As String, Designacao As String, CargaHoraria As Double, NaoEditavel As Integer, IDMatriz As Integer) As Integer

        Dim sSQL1 As String = ""
        Dim sSQL2 As String = ""
        Dim varID As Integer

        ' The lookup matches all four of Numero, Designacao, Codigo and CargaHoraria, so a change
        ' to any one of them produces a new module row instead of reusing an old one. Single
        ' quotes are doubled for the SQL literals. CargaHoraria turns into text under the current
        ' culture, and a comma separator is swapped for a dot: 22.5 shown as "22,5" becomes 22.5
        ' in the SQL.
        sSQL2 = "SELECT  PK_ModuloCurricular FROM C_ModuloCurricular WHERE (Numero = " & Numero &
                ") AND (Designacao = '" & Replace(Designacao, "'", "''") &
                "') AND (Codigo = '" & Replace(Codigo, "'", "''") &
                "') AND (CargaHoraria = " & Replace(CargaHoraria, ",", ".") &
                ") GROUP BY PK_ModuloCurricular "

        Try

            varID = 0
            ' The same lookup text serves first as an existence test and, after any insert, as the
            ' way to fetch the key, so both rely on identical matching.
            If Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL2).Tables(0).Rows.Count = 0 Then

                sSQL1 = "INSERT INTO C_ModuloCurricular (Numero, Codigo, Designacao, CargaHoraria, NaoEditavel, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                ' Dates are written as dd-MM-yyyy text and read back by CONVERT style 105, so
                ' CreatedOn and ModifiedOn hold the current date with no time part. FK_Escola is
                ' left NULL.
                sSQL1 = sSQL1 & "VALUES (" & Numero & ", '" & Replace(Codigo, "'", "''") & "', '" & Replace(Designacao, "'", "''") & "', " & Replace(CargaHoraria, ",", ".") & ", " & NaoEditavel & ", NULL, CONVERT(DATETIME, '" & DateTime.Now().ToString("dd-MM-yyyy") & "', 105), 'MIRETEC', CONVERT(DATETIME, '" & DateTime.Now().ToString("dd-MM-yyyy") & "', 105), 'MIRETEC') "

                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            End If

            ' Takes the first matching row. If nothing matches even after the insert, Rows(0)
            ' throws, and the Catch turns that into a return value of 0.
            varID = CInt(Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL2).Tables(0).Rows(0)(0))

            ' Each call with a non-zero matrix adds a new link row without checking for an
            ' existing one, so calling twice for the same pair leaves two links.
            If varID <> 0 And IDMatriz <> 0 Then

                sSQL1 = "INSERT INTO C_ModuloDisciplina (FK_ModuloCurricular, FK_MatrizCurricular, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (" & varID & ", " & IDMatriz & ", CONVERT(DATETIME,'" & DateTime.Now().ToString("dd-MM-yyyy") & "',105), 'GALMELIO-MIRETEC', CONVERT(DATETIME,'" & DateTime.Now().ToString("dd-MM-yyyy") & "',105), 'GALMELIO-MIRETEC')"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            End If

            Return varID

        Catch ex As Exception


            ' Any failure returns 0. The caller cannot tell whether the module row was inserted
            ' before the failure.
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Remaps eight old module keys, 2907 to 2914, to modules looked up by internal code, both in
    ''' the matrix links and in every offering built on the matrix. It then adds two modules into
    ''' positions 4 and 10.
    ''' </summary>
    Public Shared Sub VerificaMudarModulosFisica(IDMatriz As Integer)

        Dim sSQL1 As String = ""
        Dim DS As New DataSet

        ' The marker is module 2907 still linked to this matrix. Once the remap below has replaced
        ' it, later calls leave at this check.
        sSQL1 = "SELECT PK_ModuloDisciplina "
        sSQL1 &= "FROM C_ModuloDisciplina "
        sSQL1 &= "WHERE (FK_MatrizCurricular = " & IDMatriz & ") AND (FK_ModuloCurricular = 2907) "
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

        If DS.Tables(0).Rows.Count = 0 Then

            Exit Sub

        Else

            ' Each old key gets its own lookup code. The codes skip 4875 and 4881, the two modules
            ' inserted into the offerings at the end.
            sSQL1 = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4876) & " WHERE (FK_ModuloCurricular = 2907) AND (FK_MatrizCurricular = " & IDMatriz & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            sSQL1 = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4877) & " WHERE (FK_ModuloCurricular = 2908) AND (FK_MatrizCurricular = " & IDMatriz & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            sSQL1 = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4878) & " WHERE (FK_ModuloCurricular = 2909) AND (FK_MatrizCurricular = " & IDMatriz & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            sSQL1 = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4879) & " WHERE (FK_ModuloCurricular = 2910) AND (FK_MatrizCurricular = " & IDMatriz & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            sSQL1 = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4880) & " WHERE (FK_ModuloCurricular = 2911) AND (FK_MatrizCurricular = " & IDMatriz & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            sSQL1 = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4882) & " WHERE (FK_ModuloCurricular = 2912) AND (FK_MatrizCurricular = " & IDMatriz & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            sSQL1 = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4883) & " WHERE (FK_ModuloCurricular = 2913) AND (FK_MatrizCurricular = " & IDMatriz & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            sSQL1 = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4884) & " WHERE (FK_ModuloCurricular = 2914) AND (FK_MatrizCurricular = " & IDMatriz & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            ' Offerings are found through the distribution rows of this matrix. Each offering's
            ' module rows are then remapped on their own.
            sSQL1 = "SELECT M_OfertaCurricular.PK_OfertaCurricular "
            sSQL1 &= "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
            sSQL1 &= "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatriz & ") "
            DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            For Each dr As DataRow In DS.Tables(0).Rows

                ' Besides swapping the module key, Numero is set to 5 through 9 and then 11
                ' through 13, which leaves 4 and 10 free for the two inserts after the loop.
                sSQL1 = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4876) & ", Numero = 5 WHERE (FK_ModuloCurricular = 2907) AND (FK_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

                sSQL1 = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4877) & ", Numero = 6 WHERE (FK_ModuloCurricular = 2908) AND (FK_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

                sSQL1 = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4878) & ", Numero = 7 WHERE (FK_ModuloCurricular = 2909) AND (FK_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

                sSQL1 = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4879) & ", Numero = 8 WHERE (FK_ModuloCurricular = 2910) AND (FK_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

                sSQL1 = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4880) & ", Numero = 9 WHERE (FK_ModuloCurricular = 2911) AND (FK_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

                sSQL1 = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4882) & ", Numero = 11 WHERE (FK_ModuloCurricular = 2912) AND (FK_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

                sSQL1 = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4883) & ", Numero = 12 WHERE (FK_ModuloCurricular = 2913) AND (FK_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

                sSQL1 = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & DaIDModuloPeloCodigoInterno(4884) & ", Numero = 13 WHERE (FK_ModuloCurricular = 2914) AND (FK_OfertaCurricular = " & CInt(dr("PK_OfertaCurricular")) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

            Next

            ' Position 4 matches the gap left by the renumbering above, just before the module now
            ' numbered 5.
            InsereModuloNasOfertas(DaIDModuloPeloCodigoInterno(4875), IDMatriz, 4, 0, False)

            ' Position 10 fills the second gap, between the modules now numbered 9 and 11.
            InsereModuloNasOfertas(DaIDModuloPeloCodigoInterno(4881), IDMatriz, 10, 0, False)

        End If


    End Sub

    ''' <summary>
    ''' Sets new hour loads for a fixed list of module keys, but only while the marker module 4095
    ''' still holds 27 hours.
    ''' </summary>
    Public Shared Sub VerificaMudaCargaHorariaAreaExpressoes()

        Dim sSQL1 As String = ""
        Dim DS As New DataSet

        ' Checks that row 4095 exists with the exact value 27. Any other value, or a missing row,
        ' skips every change.
        sSQL1 = "SELECT PK_ModuloCurricular "
        sSQL1 &= "FROM C_ModuloCurricular "
        sSQL1 &= "WHERE (PK_ModuloCurricular = 4095) AND (CargaHoraria = 27) "
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

        If DS.Tables(0).Rows.Count = 0 Then
            Exit Sub
        Else
            ' Most modules get 28 hours. 4098, 4103 and 4108 get 20. The marker 4095 is among the
            ' modules changed here.
            AlteraCargaHorariaModulos(4095, 28)
            AlteraCargaHorariaModulos(4096, 28)
            AlteraCargaHorariaModulos(4097, 28)
            AlteraCargaHorariaModulos(4098, 20)
            AlteraCargaHorariaModulos(4099, 28)
            AlteraCargaHorariaModulos(4100, 28)
            AlteraCargaHorariaModulos(4101, 28)
            AlteraCargaHorariaModulos(4102, 28)
            AlteraCargaHorariaModulos(4103, 20)
            AlteraCargaHorariaModulos(4104, 28)
            AlteraCargaHorariaModulos(4105, 28)
            AlteraCargaHorariaModulos(4106, 28)
            AlteraCargaHorariaModulos(4107, 28)
            AlteraCargaHorariaModulos(4108, 20)
            AlteraCargaHorariaModulos(4109, 28)
            AlteraCargaHorariaModulos(4110, 28)
            AlteraCargaHorariaModulos(4112, 28)
            AlteraCargaHorariaModulos(4113, 28)
            AlteraCargaHorariaModulos(4111, 28)
            AlteraCargaHorariaModulos(4114, 28)
            AlteraCargaHorariaModulos(4115, 28)
        End If

    End Sub

    ''' <summary>
    ''' Same marker-guarded pattern: while module 2695 still holds 20 hours, it is set to 21 and
    ''' module 2698 to 39.
    ''' </summary>
    Public Shared Sub VerificaMudaCargaHorariaDesignComunicacaoAudioVisuais()

        Dim sSQL1 As String = ""
        Dim DS As New DataSet

        sSQL1 = "SELECT PK_ModuloCurricular "
        sSQL1 &= "FROM C_ModuloCurricular "
        ' Checks that row 2695 exists with exactly 20 hours. Any other value, or a missing row,
        ' leaves both modules untouched.
        sSQL1 &= "WHERE (PK_ModuloCurricular = 2695) AND (CargaHoraria = 20) "
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL1)

        If DS.Tables(0).Rows.Count = 0 Then
            Exit Sub
        Else
            AlteraCargaHorariaModulos(2695, 21)
            AlteraCargaHorariaModulos(2698, 39)
        End If

    End Sub


End Class
