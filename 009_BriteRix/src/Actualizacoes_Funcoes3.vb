' Shared routines that change a school database by building SQL text and passing it to
' Actualizacoes_Funcoes.ExecuteSQL or GetDataSet, with the connection string taken from a SubSonic
' DataService provider. Most routines use the provider named by the caller, and some use a fixed
' provider name. The largest routine, ColocaDisciplinaNoCurso, inserts a discipline into a
' course's curriculum. It shifts the order of later entries, creates the matrix row and its
' per-year distribution rows, adds offers, shifts and module distributions for classes already
' offered, and then links the listed modules to the matrix. After each insert, three lookup
' functions read back the new primary key and return 0 when nothing matches. The remaining
' routines are single-statement or small-loop data fixes.
Imports System.Web.Security
Imports System.Data.SqlClient
Imports SubSonic
Imports System.Web

Partial Public Class Actualizacoes_Funcoes3

    ''' <summary>
    ''' Empties the whole of D_LicencaWeb when LicencaWeb is True, otherwise the whole of D_Licenca;
    ''' there is no WHERE clause, so every row of the chosen table is removed.
    ''' </summary>
    Public Shared Sub ApagaLicencaParaFicarCom30Dias(ByVal NomeProvider As String, ByVal LicencaWeb As Boolean)
        Dim SQLAUX As String = ""

        If LicencaWeb Then
            SQLAUX = "DELETE FROM D_LicencaWeb"
        Else
            SQLAUX = "DELETE FROM D_Licenca"
        End If
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
    End Sub

    Public Shared Sub VerificaCampoNotaEquivalenciaNulo(ByVal NomeProvider As String)
        Dim SQLAUX As String = ""

        ' Only rows whose NotaPorEquivalencia is NULL change, to 0; rows that already hold a value
        ' keep it, so running this again has no further effect.
        SQLAUX = "UPDATE M_LinhaMatriculaModulo SET NotaPorEquivalencia = 0 WHERE (NotaPorEquivalencia IS NULL)"
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
    End Sub

    ''' <summary>
    ''' Inserts discipline IDDisciplina at position Ordem of course IDCurso. IDGrupoOpcaoDisciplinar
    ''' = -1 means no option group, and CargaHorariaDisciplina is written as the total and per-year
    ''' hours.
    ''' </summary>
    Public Shared Sub ColocaDisciplinaNoCurso(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal IDDisciplina As Integer, ByVal CargaHorariaDisciplina As Double, ByVal Ordem As Integer, ByVal IDGrupoOpcaoDisciplinar As Integer, ByVal IDCompFormacao As Integer)
        Dim DS As DataSet
        Dim DSTurma As DataSet

        Dim SQLAUX As String = ""
        Dim IDMatriz As Integer
        Dim Desenvolvida As Boolean = False
        Dim DR As DataRow
        Dim IDDistribuicao As Integer
        Dim DRT As DataRow
        Dim IDOferta As Integer

        SQLAUX = "SELECT PK_Matrizcurricular FROM C_MatrizCurricular WHERE (FK_Curso = " & IDCurso & ") AND (FK_Disciplina = " & IDDisciplina & ") GROUP BY PK_Matrizcurricular"

        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

        ' If the discipline already appears in this course's matrix at any order, nothing is
        ' changed, so a second call with the same course and discipline does nothing.
        If DS.Tables(0).Rows.Count <> 0 Then
            Exit Sub
        End If

        ' Only these three course keys go further; every other course returns here before any row
        ' is reordered.
        Select Case IDCurso
            Case 5263, 5264, 5239
            Case Else
                Exit Sub
        End Select

        ' Every matrix row at or after Ordem moves one place down to open the slot. For example,
        ' inserting at 4 when rows sit at 4 and 5 moves them to 5 and 6.
        SQLAUX = "SELECT * FROM C_MatrizCurricular WHERE (FK_Curso = " & IDCurso & ") AND (Ordem >= " & Ordem & ") ORDER BY Ordem"
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

        For Each DR In DS.Tables(0).Rows
            ' Each update targets a single matrix key and also requires the old order, so a row is
            ' moved once. Distribution rows of that matrix move only if their own Ordem equals the
            ' matrix's old order.
            SQLAUX = "UPDATE C_DistribuicaoCurricular SET Ordem = " & CInt(DR.Item("Ordem")) + 1 & " WHERE (FK_MatrizCurricular = " & CInt(DR.Item("PK_MatrizCurricular")) & ") AND (Ordem = " & CInt(DR.Item("Ordem")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

            SQLAUX = "UPDATE C_MatrizCurricular SET Ordem = " & CInt(DR.Item("Ordem")) + 1 & " WHERE (PK_MatrizCurricular = " & CInt(DR.Item("PK_MatrizCurricular")) & ") AND (Ordem = " & CInt(DR.Item("Ordem")) & ")"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
        Next

        ' Each entry has the form "moduleKey#moduleNumber#hours" and is later split on '#'. For
        ' example, "2541#1#30" gives module key 2541 and number 1.
        Dim DisciplinasInsercao As New List(Of String)

        ' A discipline not listed under its course leaves this list empty. The matrix,
        ' distributions and offers are still created, but no modules are linked.
        Select Case IDCurso
            Case 5263
                Select Case IDDisciplina
                    Case 118, 120
                        DisciplinasInsercao.Add("2541#1#" & 30) 'MÓDULO 1 ##   -  30 Horas
                        DisciplinasInsercao.Add("2542#2#" & 30) 'MÓDULO 2 ## - 30 Horas'
                        DisciplinasInsercao.Add("2543#3#" & 30) 'MÓDULO 3 ## - 30 Horas'
                End Select
            Case 5264
                Select Case IDDisciplina
                    Case 118, 120
                        DisciplinasInsercao.Add("2544#1#" & 30) 'MÓDULO 1 ##   -  30 Horas
                        DisciplinasInsercao.Add("2545#2#" & 30) 'MÓDULO 2 ## - 30 Horas'
                        DisciplinasInsercao.Add("2546#3#" & 30) 'MÓDULO 3 ## - 30 Horas'
                End Select
            Case 5239
                Select Case IDDisciplina
                    Case 578 'FUNCIONÁRIO JUDICIAL
                        'PRIMEIRO PERÍODO
                        DisciplinasInsercao.Add("1#1#" & 30) 'MÓDULO 1 (AF_STD_015) –   -  30 Horas
                        DisciplinasInsercao.Add("2#2#" & 24) 'MÓDULO 2 (AF_STD_018) – - 24 Horas'
                        DisciplinasInsercao.Add("3#3#" & 24) 'MÓDULO 3 (AF_STD_019) – - 24 Horas'
                        'SEGUNDO PERÍODO
                        DisciplinasInsercao.Add("4#4#" & 27) 'MÓDULO 4 (AF_STD_021) – - 27 Horas
                        DisciplinasInsercao.Add("5#5#" & 21) 'MÓDULO 5 (AF_STD_027) – - 21 Horas
                        DisciplinasInsercao.Add("6#6#" & 27) 'MÓDULO 6 (AF_STD_028) – - 27 Horas
                        'TERCEIRO PERÍODO
                        DisciplinasInsercao.Add("7#7#" & 24) 'MÓDULO 7 (AF_STD_031) – - 24 Horas
                        DisciplinasInsercao.Add("8#8#" & 36) 'MÓDULO 8 (AF_STD_036) – - 36 Horas
                        DisciplinasInsercao.Add("9#9#" & 24) 'MÓDULO 9 (AF_STD_039) – - 24 Horas
                        'QUARTO PERÍODO
                        DisciplinasInsercao.Add("10#10#" & 36) 'MÓDULO 10 (AF_STD_042) – - 36 Horas
                        DisciplinasInsercao.Add("11#11#" & 21) 'MÓDULO 11 (AF_STD_043) – - 21 Horas
                        DisciplinasInsercao.Add("12#12#" & 24) 'MÓDULO 12 (AF_STD_044) – - 24 Horas
                    Case 399 'NOTARIADO E REGISTO
                        'PRIMEIRO PERÍODO
                        DisciplinasInsercao.Add("89#1#" & 27) 'MÓDULO 1 - 27 Horas
                        DisciplinasInsercao.Add("90#2#" & 24) 'MÓDULO 2 - 24 Horas
                        DisciplinasInsercao.Add("91#3#" & 24) 'MÓDULO 3 - 24 Horas
                        DisciplinasInsercao.Add("92#4#" & 24) 'MÓDULO 4 - 24 Horas
                        DisciplinasInsercao.Add("93#5#" & 24) 'MÓDULO 5 - 24 Horas
                        DisciplinasInsercao.Add("94#6#" & 24) 'MÓDULO 6 - 24 Horas
                        DisciplinasInsercao.Add("95#7#" & 24) 'MÓDULO 7 - 24 Horas
                        DisciplinasInsercao.Add("96#8#" & 24) 'MÓDULO 8 - 24 Horas
                        DisciplinasInsercao.Add("97#9#" & 24) 'MÓDULO 9 - 24 Horas
                End Select
            Case Else
                GoTo Fim
        End Select

        ' The lookup matches course, discipline and this exact Ordem. Because the earlier check
        ' found no row for the course and discipline, it normally returns 0 and the row is created
        ' below.
        IDMatriz = DaIDMatrizPeloCursoDisciplina(NomeProvider, IDCurso, IDDisciplina, Ordem)
        'SE A DISCIPLINA (MATRIZ) AINDA NÃO EXISTIR,É CRIADA
        If IDMatriz = 0 Then
            SQLAUX = "INSERT INTO C_MatrizCurricular (FK_Curso, Ordem, CargaHorariaTotal, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_ComponenteFormacao, TemAvaliacaoExterna, FK_TipoAvaliacao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            If IDGrupoOpcaoDisciplinar = -1 Then
                ' Replace turns a decimal comma into a dot so SQL reads 22,5 as 22.5. DateTime.Now
                ' is written as text in the current culture and parsed with CONVERT style 105,
                ' which expects day-month-year order.
                SQLAUX &= "VALUES (" & IDCurso & ", " & Ordem & ", " & Replace(CargaHorariaDisciplina, ",", ".") & ", " & IDDisciplina & ", " & "NULL" & ", " & IDCompFormacao & ", 0, 2, CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "', CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "') "
            Else
                SQLAUX &= "VALUES (" & IDCurso & ", " & Ordem & ", " & Replace(CargaHorariaDisciplina, ",", ".") & ", " & IDDisciplina & ", " & IDGrupoOpcaoDisciplinar & ", " & IDCompFormacao & ", 0, 2, CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "', CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "') "
            End If

            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
            ' The insert does not return a key, so the matrix is queried again by course,
            ' discipline and order to get the new primary key.
            IDMatriz = DaIDMatrizPeloCursoDisciplina(NomeProvider, IDCurso, IDDisciplina, Ordem)
        End If

        ' Collects each distinct (class, year) pair already offered for this course. The new
        ' matrix has no distribution rows yet, so it adds no pairs, and Desenvolvida is True only
        ' if the course was already in use by classes.
        SQLAUX = "SELECT M_OfertaCurricular.FK_Turma, C_DistribuicaoCurricular.Ano "
        SQLAUX += "FROM C_MatrizCurricular INNER JOIN C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
        SQLAUX += "WHERE (C_MatrizCurricular.FK_Curso = " & IDCurso & ") "
        SQLAUX += "GROUP BY M_OfertaCurricular.FK_Turma, C_DistribuicaoCurricular.Ano "

        DSTurma = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

        Desenvolvida = DSTurma.Tables(0).Rows.Count > 0

        SQLAUX = "SELECT PK_DistribuicaoCurricular FROM C_DistribuicaoCurricular WHERE (FK_MatrizCurricular = " & IDMatriz & ") GROUP BY PK_DistribuicaoCurricular"
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

        ' Distribution rows are created only when the matrix has none: one per year from 1 to 3,
        ' each with the same Ordem and hours and school key 1.
        If DS.Tables(0).Rows.Count = 0 Then
            For i As Integer = 1 To 3
                SQLAUX = "INSERT INTO C_DistribuicaoCurricular (FK_MatrizCurricular, Ano, Ordem, CargaHorariaMaxima, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                SQLAUX &= "VALUES (" & IDMatriz & ", " & i & ", " & Ordem & ", " & Replace(CargaHorariaDisciplina, ",", ".") & ", " & "1, CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "', CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "')"
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
            Next

            'se for que a nova disciplina deve ser inserida entre outras, deve ser actualizada a ordem das disciplinas seguintes, afectadas pela inserçao também
            If Desenvolvida Then
                For Each DRT In DSTurma.Tables(0).Rows
                    ' Finds the new matrix's distribution for the class's year; a year outside 1
                    ' to 3 has none and gives 0.
                    IDDistribuicao = DaIDDistribuicaoPelaMatriz(NomeProvider, IDMatriz, DRT.Item("Ano"))

                    ' The class's existing offers are shifted before the new offer is inserted;
                    ' the reverse order would also shift the new one. For example, offers at 3, 4
                    ' and 5 with Ordem 4 become 3, 5 and 6, and the new offer takes 4.
                    SQLAUX = "UPDATE M_OfertaCurricular SET Ordem = Ordem + 1 WHERE (FK_Turma = " & CInt(DRT.Item("FK_Turma")) & ") AND (Ordem >= " & Ordem & ")"
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

                    SQLAUX = "INSERT INTO M_OfertaCurricular (FK_DistribuicaoCurricular, CargaHoraria, Ordem, NumMaximoFaltas, FK_Turma, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, NumMaxFaltInjustificadas) "
                    ' The new offer starts with zero hours, zero maximum absences and zero
                    ' unjustified absences.
                    SQLAUX &= "VALUES (" & IDDistribuicao & ", " & "0, " & Ordem & ", " & "0, " & CInt(DRT.Item("FK_Turma")) & ", " & "1, CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "', CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "', 0) "
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

                    ' Must run after the insert, because the offer key is needed for the shift row
                    ' and module rows below.
                    IDOferta = DaIDOfertaCurricularPelaDistribuicao(NomeProvider, IDDistribuicao, DRT.Item("FK_Turma"))

                    SQLAUX = "INSERT INTO M_OfertaTurno (FK_OfertaCurricular, Numero) VALUES (" & IDOferta & ", 1)"
                    Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

                    For k As Integer = 0 To DisciplinasInsercao.Count - 1
                        Dim ModuloInserir() As String = Split(DisciplinasInsercao(k), "#")

                        SQLAUX = "INSERT INTO M_DistribuicaoModulo (FK_OfertaCurricular, FK_ModuloCurricular, Ordem, Precedencia, Numero, CargaHoraria, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                        ' Each module gets Ordem 0, no precedence and 0 hours; its Numero comes
                        ' from the middle field of the list entry.
                        SQLAUX &= "VALUES (" & IDOferta & ", " & CInt(ModuloInserir(0)) & ", " & "0, NULL, " & CInt(ModuloInserir(1)) & ", " & "0, CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "', CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "')"
                        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)

                    Next
                Next
            End If
        End If

        ' This step runs whether or not distributions were created above. It adds one
        ' C_ModuloDisciplina link per list entry, using the first field as the module key.
        For k As Integer = 0 To DisciplinasInsercao.Count - 1
            Dim ModuloInserir() As String = Split(DisciplinasInsercao(k), "#")

            SQLAUX = "INSERT INTO C_ModuloDisciplina (FK_ModuloCurricular, FK_MatrizCurricular, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
            SQLAUX &= "VALUES (" & ModuloInserir(0) & ", " & IDMatriz & ", CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "', CONVERT(DATETIME,'" & DateTime.Now & "',105), '" & "GALMELIO-MIRETEC" & "')"
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
        Next

' Jump target for courses not handled by the module Select Case.
Fim:

    End Sub
    ''' <summary>
    ''' Returns the first PK_MatrizCurricular for the course, discipline and exact order, or 0 when
    ''' there is no row or the value is NULL. The Object value is converted to Integer on return.
    ''' </summary>
    Public Shared Function DaIDMatrizPeloCursoDisciplina(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal IDDisciplina As Integer, ByVal Ordem As Integer) As Integer
        Dim DS As DataSet

        Dim SQLAUX As String = ""

        SQLAUX = "SELECT PK_Matrizcurricular FROM C_MatrizCurricular WHERE (FK_Curso = " & IDCurso & ") AND (FK_Disciplina = " & IDDisciplina & ") AND (Ordem = " & Ordem & ") GROUP BY PK_Matrizcurricular"

        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
        If DS.Tables(0).Rows.Count <> 0 AndAlso DS.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
            Return DS.Tables(0).Rows(0).Item(0)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns the distribution key of the matrix for one school year, or 0 when that year has no
    ''' row.
    ''' </summary>
    Private Shared Function DaIDDistribuicaoPelaMatriz(ByVal NomeProvider As String, ByVal IDMatriz As Integer, ByVal Ano As Integer) As Integer
        Dim DS As DataSet

        Dim SQLAUX As String = ""

        SQLAUX = "SELECT PK_DistribuicaoCurricular FROM C_DistribuicaoCurricular WHERE (FK_MatrizCurricular = " & IDMatriz & ") AND (Ano = " & Ano & ") GROUP BY PK_DistribuicaoCurricular"
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
        If DS.Tables(0).Rows.Count <> 0 AndAlso DS.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
            Return DS.Tables(0).Rows(0).Item(0)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns the offer key for a distribution and class, or 0 if none; ColocaDisciplinaNoCurso
    ''' calls it right after inserting that offer.
    ''' </summary>
    Private Shared Function DaIDOfertaCurricularPelaDistribuicao(ByVal NomeProvider As String, ByVal IDDistribuicao As Integer, ByVal IDTurma As Integer) As Integer
        Dim DS As DataSet

        Dim SQLAUX As String = ""

        SQLAUX = "SELECT PK_OfertaCurricular FROM M_OfertaCurricular WHERE (FK_DistribuicaoCurricular = " & IDDistribuicao & ") AND (FK_Turma = " & IDTurma & ") GROUP BY PK_OfertaCurricular"
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
        If DS.Tables(0).Rows.Count <> 0 AndAlso DS.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
            Return DS.Tables(0).Rows(0).Item(0)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Makes sure a module with the given internal code exists and is linked to matrix IDMatriz.
    ''' Module lookup and creation use helpers that take no provider, and the link query always uses
    ''' "SubSonicProvider" whatever NomeProvider holds.
    ''' </summary>
    Public Shared Sub CriaModulosFaltamDisciplinaDoCurso(ByVal NomeProvider As String, ByVal IDMatriz As Integer, ByVal CodigoInternoModulo As Integer, ByVal NomeModulo As String, ByVal NumeroModulo As Integer, ByVal CodigoModulo As String, ByVal CargaHoraria As Double)
        Dim IDModulo As Integer
        Dim SQLAUX As String = ""

        'CRIANDO O PROVISORIAMENTE O MÓDULO
        IDModulo = Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(CodigoInternoModulo)

        ' The module is created only when the internal-code lookup finds none. It is then looked
        ' up again to get its key.
        If IDModulo = 0 Then
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(NumeroModulo, CodigoModulo, NomeModulo, CargaHoraria, CodigoInternoModulo)
            IDModulo = Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(CodigoInternoModulo)
        End If

        SQLAUX = "SELECT PK_ModuloDisciplina FROM C_ModuloDisciplina " & _
                 " WHERE (FK_MatrizCurricular = " & IDMatriz & ") AND (FK_ModuloCurricular = " & IDModulo & ") " & _
                 "GROUP BY PK_ModuloDisciplina "
        Dim DS As DataSet = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLAUX)

        ' The link is inserted only when no C_ModuloDisciplina row already pairs this matrix and
        ' module, so repeated calls do not duplicate it.
        If DS.Tables(0).Rows.Count = 0 Then
            Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, NumeroModulo, CodigoModulo, NomeModulo, CargaHoraria, 1, IDModulo)
        End If
    End Sub

    ''' <summary>
    ''' Sets AnoLectivo on every course-direction minute from its Data, treating September as the
    ''' start of a school year.
    ''' </summary>
    Public Shared Sub ColocaAnoLectivoActasDC(ByVal NomeProvider As String)
        Dim SQLAUX As String = "SELECT PK_ActaDireccaoCurso, Data FROM M_ActasDireccaoCurso"
        Dim DS As DataSet = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
        For Each DR As DataRow In DS.Tables(0).Rows
            Try
                ' A Data that cannot be converted to Date, such as DBNull, throws here; the Catch
                ' below skips that row and the loop continues.
                Dim Data As Date = DR.Item("Data")
                ' Months 1 to 8 belong to the school year that began the previous calendar year. A
                ' minute in month 3 of year Y gets Y-1, while one in month 9 of year Y gets Y.
                Select Case Data.Month
                    Case 1, 2, 3, 4, 5, 6, 7, 8
                        SQLAUX = "UPDATE M_ActasDireccaoCurso SET AnoLectivo = " & Data.Year - 1 & " WHERE (PK_ActaDireccaoCurso = " & CInt(DR.Item("PK_ActaDireccaoCurso")) & ")"
                    Case Else
                        SQLAUX = "UPDATE M_ActasDireccaoCurso SET AnoLectivo = " & Data.Year & " WHERE (PK_ActaDireccaoCurso = " & CInt(DR.Item("PK_ActaDireccaoCurso")) & ")"
                End Select
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Chooses one school cluster and writes it into FK_EscolaAgrupamento of every M_Turma row.
    ''' Clusters are read through "SubSonicProviderIdentificacao" and classes are updated through
    ''' "SubSonicProvider".
    ''' </summary>
    Public Shared Sub ColocaFKEscolaAgrupamento_Turmas()
        Dim DS As DataSet
        Dim SQLAUX As String = ""

        Dim IDEscolaAgrupamento As Integer

        DS = New DataSet
        IDEscolaAgrupamento = 0

        ' A cluster with a non-zero FK_EscolaSede is preferred, and only the first returned row is
        ' used.
        SQLAUX = "SELECT PK_EscolaAgrupamento FROM D_EscolasAgrupamento WHERE (FK_EscolaSede <> 0) GROUP BY PK_EscolaAgrupamento"
        DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, SQLAUX)
        If DS.Tables(0).Rows.Count <> 0 AndAlso DS.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
            IDEscolaAgrupamento = DS.Tables(0).Rows(0).Item(0)
        End If

        ' If no cluster has a seat school, any cluster is taken as a fallback.
        If IDEscolaAgrupamento = 0 Then
            SQLAUX = "SELECT PK_EscolaAgrupamento FROM D_EscolasAgrupamento GROUP BY PK_EscolaAgrupamento"
            DS = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, SQLAUX)
            If DS.Tables(0).Rows.Count <> 0 AndAlso DS.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                IDEscolaAgrupamento = DS.Tables(0).Rows(0).Item(0)
            End If
        End If

        ' When no cluster exists at all, M_Turma is left unchanged.
        If IDEscolaAgrupamento <> 0 Then
            SQLAUX = "UPDATE M_Turma SET FK_EscolaAgrupamento = " & IDEscolaAgrupamento & ""
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLAUX)
        End If

    End Sub

    Public Shared Sub CorrigePortariaCurso(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal Portaria As String)
        Dim SQLAUX As String = ""


        ' Single quotes are doubled so a Portaria containing an apostrophe stays one SQL string
        ' literal; only the course with key IDCurso is updated.
        SQLAUX = "UPDATE C_Curso SET Portaria = '" & Replace(Portaria, "'", "''") & "' WHERE (PK_Curso = " & IDCurso & ")"
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQLAUX)
    End Sub

End Class
