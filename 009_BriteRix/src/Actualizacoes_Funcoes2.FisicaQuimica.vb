' Rewrites curriculum module data directly in the database through SubSonic's default connection,
' using hand-built SQL run by Actualizacoes_Funcoes.GetDataSet and ExecuteSQL.
' VerificaModulosFQCursoTCCMedicoes and VerificaModulosFQCursoTCC follow the same path. They stop
' unless a matrix still has a C_ModuloDisciplina row for module 133. They then rebuild the
' matrix's module list, remap old module IDs in M_DistribuicaoModulo for every offer of the
' matrix, add two modules with InsereModuloNasOfertas, and renumber the modules of each Turma.
' VerificaModulosFrancesIniciacao maps nine old module IDs onto six new ones across three matrices
' and deletes the leftovers. DaIDModulo looks up a module ID by number, code and name, with a
' fallback.
Imports SubSonic

Partial Public Class Actualizacoes_Funcoes2


    ''' <summary>
    ''' Returns the highest PK_ModuloCurricular whose Numero, Codigo and Designacao all match
    ''' exactly, or IDModDefeito when none match, so callers always get a usable ID.
    ''' </summary>
    Public Shared Function DaIDModulo(ByVal IDModDefeito As Integer, ByVal NumeroModulo As Integer, ByVal CodigoModulo As String, ByVal NomeModulo As String) As Integer
        Dim SQL As String = ""
        Dim dados As New DataSet
        ' Single quotes in code and name are doubled so the values stay inside their SQL string
        ' literals, e.g. a name containing O'Neil is sent as O''Neil.
        SQL = "SELECT MAX(PK_ModuloCurricular) AS ID FROM C_ModuloCurricular WHERE (Numero = " & NumeroModulo & ") AND (Codigo = '" & Replace(CodigoModulo, "'", "''") & "') AND (Designacao = '" & Replace(NomeModulo, "'", "''") & "') "
        dados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        ' MAX over zero matching rows still returns one row holding NULL, so the IsDBNull test is
        ' what actually sends the no-match case to the default; the row count test only covers an
        ' empty result.
        If dados.Tables(0).Rows.Count <> 0 AndAlso Not IsDBNull(dados.Tables(0).Rows(0).Item(0)) Then
            Return CInt(dados.Tables(0).Rows(0).Item(0))
        Else
            Return IDModDefeito
        End If

    End Function


    ''' <summary>
    ''' Hard-wired form of VerificaModulosFQCursoTCC for matrix 1043 with literal module IDs; unlike
    ''' that routine it does not remap module 151.
    ''' </summary>
    Public Shared Sub VerificaModulosFQCursoTCCMedicoes()
        Dim SQL As String = ""
        Dim dados As New DataSet
        SQL = "SELECT PK_ModuloDisciplina "
        SQL &= "FROM C_ModuloDisciplina "
        SQL &= "WHERE (FK_MatrizCurricular = 1043) AND (FK_ModuloCurricular = 133) "
        dados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        ' Guard: the whole update runs only while matrix 1043 still has a C_ModuloDisciplina row
        ' for module 133. The DELETE in the next call removes that row, so a second run stops here
        ' unless something re-adds module 133 for the matrix.
        If dados.Tables(0).Rows.Count = 0 Then Exit Sub
        ' Rebuilds the matrix's module list before the distribution rows are touched, so
        ' C_ModuloDisciplina is already in its new shape when the offers are remapped.
        CriaEstruturaModulosDisciplinaFisicaQuimica(1043)
        SQL = "SELECT M_OfertaCurricular.PK_OfertaCurricular "
        SQL &= "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
        SQL &= "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = 1043) "
        dados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        ' Each offer is remapped one module at a time: 133 to 4877, 134 to 4878 and 135 to 4879.
        ' Rows of other offers and other modules are left as they are.
        For Each row As DataRow In dados.Tables(0).Rows
            SQL = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = 4877 WHERE (FK_ModuloCurricular = 133) AND (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            SQL = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = 4878 WHERE (FK_ModuloCurricular = 134) AND (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            SQL = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = 4879 WHERE (FK_ModuloCurricular = 135) AND (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        Next
        ' Both inserts run after the remapping and before the renumbering, so the new modules take
        ' part in the sequence built below.
        InsereModuloNasOfertas(4875, 1043, 4, 24, False)
        InsereModuloNasOfertas(4881, 1043, 10, 36, False)
        dados = New DataSet
        SQL = "SELECT M_OfertaCurricular.FK_Turma "
        SQL &= "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
        SQL &= "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = 1043) "
        ' Grouping by FK_Turma gives each class once, even when it has several offers in the
        ' matrix, so each class is renumbered a single time.
        SQL &= "GROUP BY M_OfertaCurricular.FK_Turma"
        dados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        For Each row As DataRow In dados.Tables(0).Rows
            Dim NovoNumeroModulo As Integer = 0
            SQL = "SELECT M_DistribuicaoModulo.PK_DistribuicaoModulo, M_DistribuicaoModulo.FK_ModuloCurricular "
            SQL &= "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular INNER JOIN M_DistribuicaoModulo ON M_OfertaCurricular.PK_OfertaCurricular = M_DistribuicaoModulo.FK_OfertaCurricular INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular "
            SQL &= "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = 1043) AND (M_OfertaCurricular.FK_Turma = " & CInt(row("FK_Turma")) & ") "
            ' The order by existing Numero, then Codigo, decides the new sequence. Rows with equal
            ' Numero are split by module code.
            SQL &= "ORDER BY M_DistribuicaoModulo.Numero, C_ModuloCurricular.Codigo "
            Dim SQL1 = ""
            Dim dados1 As New DataSet
            dados1 = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            For Each row1 As DataRow In dados1.Tables(0).Rows
                ' The counter advances on every row, pinned ones included, so unpinned rows keep
                ' their ordinal position. Example: rows X, Y, module 137, Z get 1, 2, 11 and 4.
                NovoNumeroModulo += 1
                SQL1 = ""
                ' Module 137 is always set to 11 and module 4881 to 10, whatever their position;
                ' every other row takes the running counter.
                If CInt(row1("FK_ModuloCurricular")) = 137 Then
                    SQL1 = "UPDATE M_DistribuicaoModulo SET Numero = 11 WHERE (PK_DistribuicaoModulo = " & CInt(row1("PK_DistribuicaoModulo")) & ") "
                ElseIf CInt(row1("FK_ModuloCurricular")) = 4881 Then
                    SQL1 = "UPDATE M_DistribuicaoModulo SET Numero = 10 WHERE (PK_DistribuicaoModulo = " & CInt(row1("PK_DistribuicaoModulo")) & ") "
                Else
                    SQL1 = "UPDATE M_DistribuicaoModulo SET Numero = " & NovoNumeroModulo & " WHERE (PK_DistribuicaoModulo = " & CInt(row1("PK_DistribuicaoModulo")) & ") "
                End If
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Replaces the matrix's module list outright: every C_ModuloDisciplina row of the matrix is
    ''' deleted, then 27 modules numbered 1 to 27 are created through CriaNovoModulo.
    ''' </summary>
    Public Shared Sub CriaEstruturaModulosDisciplinaFisicaQuimica(ByVal IDMatrizCurricular As Integer)
        Dim SQL As String = ""
        ' Deleting first means repeated calls do not pile up duplicates, but it also discards any
        ' module rows for the matrix that are not in the list below.
        SQL = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = " & IDMatrizCurricular & ") "
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

        CriaNovoModulo(1, "F1", "Forças e Movimentos", 21, 1, IDMatrizCurricular)
        CriaNovoModulo(2, "E1.F1", "Estática", 9, 1, IDMatrizCurricular)
        CriaNovoModulo(3, "E2.F1", "Trabalho e Energia", 6, 1, IDMatrizCurricular)
        CriaNovoModulo(4, "E3.F1", "Máquinas Simples", 24, 1, IDMatrizCurricular)
        CriaNovoModulo(5, "F2", "Hidrostática e Hidrodinâmica", 21, 1, IDMatrizCurricular)
        CriaNovoModulo(6, "F3", "Luz e Fontes de Luz", 12, 1, IDMatrizCurricular)
        CriaNovoModulo(7, "E1.F3", "Óptica Geométrica", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(8, "E2.F3", "Óptica Ondulatória e Óptica Quântica", 9, 1, IDMatrizCurricular)
        CriaNovoModulo(9, "F4", "Circuitos Eléctricos", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(10, "E.F4", "Circuitos Eléctricos de Corrente Alternada", 36, 1, IDMatrizCurricular)
        CriaNovoModulo(11, "F5", "Termodinâmica", 21, 1, IDMatrizCurricular)
        CriaNovoModulo(12, "F6", "Som", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(13, "E.F6", "Som e Música", 12, 1, IDMatrizCurricular)
        CriaNovoModulo(14, "Q1", "Estrutura Atómica. Tabela Periódica. Ligação Química", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(15, "E.Q1", "Modelo Quântico para o Átomo", 9, 1, IDMatrizCurricular)
        CriaNovoModulo(16, "Q2", "Soluções", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(17, "E.Q2", "Colóides e Suspensões", 6, 1, IDMatrizCurricular)
        CriaNovoModulo(18, "Q3", "Reacções Químicas. Equilíbrio Químico Homogéneo", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(19, "E.Q3", "Equilíbrio Químico Heterogéneo", 6, 1, IDMatrizCurricular)
        CriaNovoModulo(20, "Q4", "Equilíbrio de Ácido-base", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(21, "E.Q4", "Titulações Ácido-base", 6, 1, IDMatrizCurricular)
        CriaNovoModulo(22, "Q5", "Equilíbrio de Oxidação-redução", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(23, "E.Q5", "Electroquímica", 12, 1, IDMatrizCurricular)
        CriaNovoModulo(24, "Q6", "Estado Físico das Substâncias e Interacções Moleculares. Estado Gasoso.", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(25, "Q7", "Compostos Orgânicos. Reacções Químicas", 18, 1, IDMatrizCurricular)
        CriaNovoModulo(26, "E1.Q7", "Polímeros e Materiais Poliméricos", 9, 1, IDMatrizCurricular)
        CriaNovoModulo(27, "E2.Q7", "Ligas Metálicas, Materiais Cerâmicos e Compósitos", 9, 1, IDMatrizCurricular)

    End Sub

    ''' <summary>
    ''' Parameterised form of the Medicoes routine for any matrix. NovaFormadeVerIDModulo picks
    ''' whether the target module IDs are looked up or taken as literal values.
    ''' </summary>
    Public Shared Sub VerificaModulosFQCursoTCC(ByVal IDMatrizCurricular As Integer, ByVal NovaFormadeVerIDModulo As Boolean)
        Dim SQL As String = ""
        Dim dados As New DataSet
        SQL = "SELECT PK_ModuloDisciplina "
        SQL &= "FROM C_ModuloDisciplina "
        SQL &= "WHERE (FK_MatrizCurricular = " & IDMatrizCurricular & ") AND (FK_ModuloCurricular = 133) "
        dados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        ' Same guard as in VerificaModulosFQCursoTCCMedicoes: without a module 133 row for the
        ' matrix nothing is changed. The rebuild below deletes that row.
        If dados.Tables(0).Rows.Count = 0 Then Exit Sub
        'Verificar se existem os módulos de F1-1011 de Lei de Ohm e TCCMedicoes
        CriaEstruturaModulosDisciplinaFisicaQuimica(IDMatrizCurricular)

        Dim IDF1Ohm As Integer = 0
        Dim IDOhmCircuitos As Integer = 0
        Dim IDLeiOhm As Integer = 0
        Dim IDMedicoesQuimica As Integer = 0
        Dim IDMedicoesFisica As Integer = 0
        Dim IDMedicoesQuimicaIniciacao As Integer = 0
        ' When True, each ID goes through DaIDModuloPeloCodigoInterno with the literal as input.
        ' When False, the literals themselves are used. Either way, the six variables feed the
        ' remapping, the inserts and the pinned renumbering below.
        If NovaFormadeVerIDModulo Then
            IDF1Ohm = DaIDModuloPeloCodigoInterno(4877)
            IDOhmCircuitos = DaIDModuloPeloCodigoInterno(4878)
            IDLeiOhm = DaIDModuloPeloCodigoInterno(4879)
            IDMedicoesQuimica = DaIDModuloPeloCodigoInterno(4896)
            IDMedicoesFisica = DaIDModuloPeloCodigoInterno(4875)
            IDMedicoesQuimicaIniciacao = DaIDModuloPeloCodigoInterno(4881)
        Else
            IDF1Ohm = 4877
            IDOhmCircuitos = 4878
            IDLeiOhm = 4879
            IDMedicoesQuimica = 4896
            IDMedicoesFisica = 4875
            IDMedicoesQuimicaIniciacao = 4881
        End If
        SQL = "SELECT M_OfertaCurricular.PK_OfertaCurricular "
        SQL &= "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
        SQL &= "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatrizCurricular & ") "
        dados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        ' Besides the three remaps of the Medicoes routine, this one also moves module 151 to
        ' IDMedicoesQuimica in each offer of the matrix.
        For Each row As DataRow In dados.Tables(0).Rows
            SQL = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & IDF1Ohm & " WHERE (FK_ModuloCurricular = 133) AND (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            SQL = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & IDOhmCircuitos & " WHERE (FK_ModuloCurricular = 134) AND (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            SQL = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & IDLeiOhm & " WHERE (FK_ModuloCurricular = 135) AND (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            SQL = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & IDMedicoesQuimica & " WHERE (FK_ModuloCurricular = 151) AND (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        Next
        ' Uses the looked-up IDs, so with NovaFormadeVerIDModulo set the inserted modules follow
        ' the same resolution as the remapping.
        InsereModuloNasOfertas(IDMedicoesFisica, IDMatrizCurricular, 4, 24, False)
        InsereModuloNasOfertas(IDMedicoesQuimicaIniciacao, IDMatrizCurricular, 10, 36, False)

        dados = New DataSet
        SQL = "SELECT M_OfertaCurricular.FK_Turma "
        SQL &= "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
        SQL &= "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatrizCurricular & ") "
        SQL &= "GROUP BY M_OfertaCurricular.FK_Turma"
        dados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
        ' Renumbers per class exactly as in the Medicoes routine, counting every row and pinning
        ' module 137 to 11.
        For Each row As DataRow In dados.Tables(0).Rows
            Dim NovoNumeroModulo As Integer = 0
            SQL = "SELECT M_DistribuicaoModulo.PK_DistribuicaoModulo, M_DistribuicaoModulo.FK_ModuloCurricular "
            SQL &= "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular INNER JOIN M_DistribuicaoModulo ON M_OfertaCurricular.PK_OfertaCurricular = M_DistribuicaoModulo.FK_OfertaCurricular INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular "
            SQL &= "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatrizCurricular & ") AND (M_OfertaCurricular.FK_Turma = " & CInt(row("FK_Turma")) & ") "
            SQL &= "ORDER BY M_DistribuicaoModulo.Numero, C_ModuloCurricular.Codigo "
            Dim SQL1 = ""
            Dim dados1 As New DataSet
            dados1 = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            For Each row1 As DataRow In dados1.Tables(0).Rows
                NovoNumeroModulo += 1
                SQL1 = ""
                If CInt(row1("FK_ModuloCurricular")) = 137 Then
                    SQL1 = "UPDATE M_DistribuicaoModulo SET Numero = 11 WHERE (PK_DistribuicaoModulo = " & CInt(row1("PK_DistribuicaoModulo")) & ") "
                ElseIf CInt(row1("FK_ModuloCurricular")) = IDMedicoesQuimicaIniciacao Then
                    SQL1 = "UPDATE M_DistribuicaoModulo SET Numero = 10 WHERE (PK_DistribuicaoModulo = " & CInt(row1("PK_DistribuicaoModulo")) & ") "
                Else
                    SQL1 = "UPDATE M_DistribuicaoModulo SET Numero = " & NovoNumeroModulo & " WHERE (PK_DistribuicaoModulo = " & CInt(row1("PK_DistribuicaoModulo")) & ") "
                End If
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Replaces old module IDs with new ones for matrices 261, 444 and 406, both in
    ''' C_ModuloDisciplina and in each offer's M_DistribuicaoModulo rows.
    ''' </summary>
    Public Shared Sub VerificaModulosFrancesIniciacao()
        Dim SQL As String = ""
        Dim dados As New DataSet

        Dim ListaMatrizes As New List(Of Integer)
        Dim ListaModulosVelhos As New List(Of Integer)
        Dim ListaModulosNovos As New List(Of Integer)
        ListaMatrizes.Add(261)
        ListaMatrizes.Add(444)
        ListaMatrizes.Add(406)
        ' The two lists are paired by index: old 98 to 103 map to new 4331 to 4336. Old 104, 105
        ' and 106 have no partner and are deleted.
        ListaModulosVelhos.Add(98)
        ListaModulosVelhos.Add(99)
        ListaModulosVelhos.Add(100)
        ListaModulosVelhos.Add(101)
        ListaModulosVelhos.Add(102)
        ListaModulosVelhos.Add(103)
        ListaModulosVelhos.Add(104)
        ListaModulosVelhos.Add(105)
        ListaModulosVelhos.Add(106)
        ListaModulosNovos.Add(4331)
        ListaModulosNovos.Add(4332)
        ListaModulosNovos.Add(4333)
        ListaModulosNovos.Add(4334)
        ListaModulosNovos.Add(4335)
        ListaModulosNovos.Add(4336)

        Dim IndexMat As Integer
        Dim i, II, III As Integer

        For i = 0 To ListaMatrizes.Count - 1
            SQL = "SELECT PK_ModuloDisciplina FROM C_ModuloDisciplina "
            ' A matrix is processed only if it still has a row for the first old module (98).
            ' Matrices already converted are skipped with Continue For.
            SQL &= " WHERE (FK_MatrizCurricular = " & ListaMatrizes(i) & ") AND (FK_ModuloCurricular = " & ListaModulosVelhos(0) & ") "
            SQL &= "GROUP BY PK_ModuloDisciplina "
            Dim dados1 As DataSet = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            If dados1.Tables(0).Rows.Count = 0 Then
                Continue For
            End If
            'alterar em module disponibilizado
            IndexMat = 0

            For II = 0 To ListaModulosNovos.Count - 1
                SQL = "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = " & ListaModulosNovos(II) & " WHERE (FK_ModuloCurricular = " & ListaModulosVelhos(II) & ") AND (FK_MatrizCurricular = " & ListaMatrizes(i) & ")"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
                ' After the loop IndexMat is 5, the last paired index, so the delete loop below
                ' covers old indices 6 to 8.
                IndexMat = II
            Next
            ' With 9 old and 6 new IDs this loop runs for indices 6, 7 and 8. If the lists were
            ' the same length it would not run.
            For III = IndexMat + 1 To ListaModulosVelhos.Count - 1
                SQL = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = " & ListaMatrizes(i) & ") AND (FK_ModuloCurricular = " & ListaModulosVelhos(III) & ") "
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            Next


            'Actualiza a tabela do modulo distribuido
            SQL = "SELECT M_OfertaCurricular.PK_OfertaCurricular "
            SQL &= "FROM C_DistribuicaoCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
            SQL &= "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & ListaMatrizes(i) & ") "
            dados = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            For Each row As DataRow In dados.Tables(0).Rows

                ' IndexMat is reset for each offer and ends at 5 again, giving the same three
                ' unpaired modules to remove per offer.
                IndexMat = 0
                For II = 0 To ListaModulosNovos.Count - 1
                    SQL = "UPDATE M_DistribuicaoModulo SET FK_ModuloCurricular = " & ListaModulosNovos(II) & " WHERE (FK_ModuloCurricular = " & ListaModulosVelhos(II) & ") AND (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ")"
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
                    IndexMat = II
                Next
                For III = IndexMat + 1 To ListaModulosVelhos.Count - 1
                    ' Rows in M_LinhaMatriculaModulo are removed before their M_DistribuicaoModulo
                    ' rows. The subquery finds them through those distribution rows, so reversing
                    ' the two deletes would leave them in place.
                    SQL = "DELETE FROM M_LinhaMatriculaModulo WHERE (FK_DistribuicaoModulo IN (SELECT PK_DistribuicaoModulo FROM M_DistribuicaoModulo WHERE (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ") AND (FK_ModuloCurricular = " & ListaModulosVelhos(III) & "))) "
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
                    SQL = "DELETE FROM M_DistribuicaoModulo WHERE (FK_OfertaCurricular = " & CInt(row("PK_OfertaCurricular")) & ") AND (FK_ModuloCurricular = " & ListaModulosVelhos(III) & ") "
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
                Next
            Next
        Next

    End Sub
End Class
