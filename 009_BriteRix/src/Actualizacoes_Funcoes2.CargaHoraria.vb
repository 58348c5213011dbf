' Applies one-off corrections to course data: workload (CargaHoraria) changes on fixed modules in
' C_ModuloCurricular, moving a course's subject to a new one, and adding a module list to one
' course. Each Verifica routine first looks up one marker module with its old workload and exits
' if no row is found. After the update that marker no longer matches, so a second run does
' nothing. All statements run through Actualizacoes_Funcoes on the SubSonicProvider default
' connection, with SQL built by joining numeric arguments into the text. Only
' CorrigeCargaHorariaModulo catches errors itself.
Imports SubSonic

Partial Public Class Actualizacoes_Funcoes2

    ''' <summary>
    ''' Module 2689 at 20 hours is the guard for the whole batch, so 2693 and 2694 are updated only
    ''' while 2689 still has its old value.
    ''' </summary>
    Shared Sub VerificaMudaCargaHorariaSistemadeInformacao()
        Dim sSQL As String = ""
        Dim dsCursos As New DataSet
        sSQL = "SELECT PK_ModuloCurricular "
        sSQL &= "FROM C_ModuloCurricular "
        sSQL &= "WHERE (PK_ModuloCurricular = 2689) AND (CargaHoraria = 20) "
        dsCursos = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
        ' No rows means the change was already applied or the module is missing. Either way
        ' nothing is updated.
        If dsCursos.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        AlteraCargaHorariaModulos(2689, 21)
        AlteraCargaHorariaModulos(2693, 30)
        AlteraCargaHorariaModulos(2694, 30)
    End Sub

    ''' <summary>
    ''' Same guard pattern with a single module. Marker 4136 at 21 hours becomes 24, after which the
    ''' check fails on later runs.
    ''' </summary>
    Shared Sub VerificaMudaCargaHorariaAnimadorSocioCultural()
        Dim sSQL As String = ""
        Dim dsCursos As New DataSet
        sSQL = "SELECT PK_ModuloCurricular "
        sSQL &= "FROM C_ModuloCurricular "
        sSQL &= "WHERE (PK_ModuloCurricular = 4136) AND (CargaHoraria = 21) "
        dsCursos = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
        If dsCursos.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        AlteraCargaHorariaModulos(4136, 24)
    End Sub

    ''' <summary>
    ''' Marker 2709 at 50 hours gates fourteen updates for modules 2709 to 2722. VersaoWeb only
    ''' picks how an error is reported. Each call catches its own exception, so one failed update
    ''' does not stop the later ones.
    ''' </summary>
    Shared Sub VerificaMudaCargaHorariaTecnicasMultimedia(ByVal VersaoWeb As Boolean)
        Dim sSQL As String = ""
        Dim dsCursos As New DataSet
        sSQL = "SELECT PK_ModuloCurricular "
        sSQL &= "FROM C_ModuloCurricular "
        sSQL &= "WHERE (PK_ModuloCurricular = 2709) AND (CargaHoraria = 50) "
        dsCursos = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
        If dsCursos.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        CorrigeCargaHorariaModulo(51, 2709, VersaoWeb)
        CorrigeCargaHorariaModulo(39, 2710, VersaoWeb)
        CorrigeCargaHorariaModulo(39, 2711, VersaoWeb)
        CorrigeCargaHorariaModulo(51, 2712, VersaoWeb)
        CorrigeCargaHorariaModulo(27, 2713, VersaoWeb)
        CorrigeCargaHorariaModulo(30, 2714, VersaoWeb)
        CorrigeCargaHorariaModulo(63, 2715, VersaoWeb)
        CorrigeCargaHorariaModulo(36, 2716, VersaoWeb)
        CorrigeCargaHorariaModulo(36, 2717, VersaoWeb)
        CorrigeCargaHorariaModulo(36, 2718, VersaoWeb)
        CorrigeCargaHorariaModulo(36, 2719, VersaoWeb)
        CorrigeCargaHorariaModulo(36, 2720, VersaoWeb)
        CorrigeCargaHorariaModulo(36, 2721, VersaoWeb)
        CorrigeCargaHorariaModulo(36, 2722, VersaoWeb)

    End Sub

    ''' <summary>
    ''' CargaHoraria is a Double, and joining it to the string formats it with the current culture.
    ''' The Replace turns a decimal comma into a dot for the SQL literal. For example, 21.5 under a
    ''' comma culture becomes "21,5" and then "21.5". There is no Try here, so exceptions reach the
    ''' caller.
    ''' </summary>
    Shared Sub AlteraCargaHorariaModulos(ByVal IDModulo As Integer, ByVal CargaHoraria As Double)

        Dim sSQL As String = ""

        sSQL = "UPDATE C_ModuloCurricular SET CargaHoraria = " & Replace(CargaHoraria, ",", ".") & " WHERE (PK_ModuloCurricular = " & IDModulo & ")"
        Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

    End Sub

    ''' <summary>
    ''' Horas is an Integer, so no decimal formatting is needed. With VersaoWeb True the error goes
    ''' to EscreveLogErro, labelled with the module id. Otherwise it is shown in a message box and
    ''' the method returns normally.
    ''' </summary>
    Shared Sub CorrigeCargaHorariaModulo(ByVal Horas As Integer, ByVal IDModulo As Integer, ByVal VersaoWeb As Boolean)
        Dim sSQL As String = ""
        Try
            sSQL = "UPDATE C_ModuloCurricular SET CargaHoraria = " & Horas & " WHERE (PK_ModuloCurricular = " & IDModulo & ") "
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
        Catch ex As Exception
            If VersaoWeb = True Then
                BriteRix.DAL.ActualizacaoService.EscreveLogErro("Corrige Carga Horaria Modulo '" & IDModulo & "'", ex.Message)
            Else
                MsgBox(ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The row linking the old subject to the course is the gate for every update. If the course
    ''' has no such row, no table is changed, even when MudaDisciplinaNasOutrasTabelas is True.
    ''' </summary>
    Shared Sub MudaDisciplinaDeCurso(ByVal IDCurso As Integer, ByVal IDDisciplinaAntiga As Integer, ByVal IDDisciplinaNova As Integer, ByVal MudaDisciplinaNasOutrasTabelas As Boolean)
        Dim sSQL As String = "SELECT C_MatrizCurricular.PK_MatrizCurricular "
        Dim dvAux As DataSet
        sSQL &= "FROM C_MatrizCurricular "
        sSQL &= "WHERE (FK_Disciplina = " & IDDisciplinaAntiga & ") AND (FK_Curso = " & IDCurso & ") "
        sSQL &= "GROUP BY C_MatrizCurricular.PK_MatrizCurricular "
        dvAux = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
        If dvAux.Tables(0).Rows.Count <> 0 Then
            ' Only the first returned key is reassigned. If several matrix rows link the course to
            ' the old subject, the others keep it.
            sSQL = "UPDATE C_MatrizCurricular SET FK_Disciplina = " & IDDisciplinaNova & " WHERE (PK_MatrizCurricular = " & CInt(dvAux.Tables(0).Rows(0).Item(0)) & ") "
            Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
            If MudaDisciplinaNasOutrasTabelas = True Then
                ' These three updates filter by subject only, not by course, so they change every
                ' row with the old subject id.
                sSQL = "UPDATE M_ProvaRecuperacao SET FK_Disciplina = " & IDDisciplinaNova & " WHERE (FK_Disciplina = " & IDDisciplinaAntiga & ") "
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
                sSQL = "UPDATE P_ProfessorSinteses SET FK_Disciplina = " & IDDisciplinaNova & " WHERE (FK_Disciplina = " & IDDisciplinaAntiga & ") "
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
                sSQL = "UPDATE P_ProfessorSumario SET FK_Disciplina = " & IDDisciplinaNova & " WHERE (FK_Disciplina = " & IDDisciplinaAntiga & ") "
                Actualizacoes_Funcoes.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds modules numbered 1 to 9 to course 1725 in order through InsereModuloComMatriz, with no
    ''' check made here before inserting.
    ''' </summary>
    Shared Sub VerificaModulosTecnicoSegurancaSalvamento()
        InsereModuloComMatriz(1725, 1, "1", "O Técnico de Segurança e Salvamento em Meio Aquático de Nível III e o Salva Vidas Aquáticos de Nível II", 28, 1, 0)
        InsereModuloComMatriz(1725, 2, "2", "Gestão de Recursos Humanos em POSAs Diferenciados", 30, 1, 0)
        InsereModuloComMatriz(1725, 3, "3", "Psicologia Aplicada aos Intervenientes em Situações dos PON", 34, 1, 0)
        InsereModuloComMatriz(1725, 4, "4", "Riscos Profissionais dos Voluntários e/ou Profissionais no SInQSalvA", 32, 1, 0)
        InsereModuloComMatriz(1725, 5, "5", "Métodos de Organização nas Diversas Componentes do Modelo SInQSalvA", 24, 1, 0)
        InsereModuloComMatriz(1725, 6, "6", "Psicologia e Relações Humanas Especiais nos PAE", 18, 1, 0)
        InsereModuloComMatriz(1725, 7, "7", "Introdução ao DeHuSA - Desporto Humanitário de Salvamento Aquático", 22, 1, 0)
        InsereModuloComMatriz(1725, 8, "8", "Aplicações DeHuSA aos Diversos Desportos Aquáticos e Náuticos: Natação, Surf, Canoagem, Remo, Motonáutica, Vela, etc.", 36, 1, 0)
        ' The doubled quotes put literal quotation marks inside the module name.
        InsereModuloComMatriz(1725, 9, "9", "Organização das Competições DeHuSA, Nacionais, Europeias e Mundiais - Modelo do ILS - ""Federação Mundial de Salva Vidas""", 36, 1, 0)
    End Sub


End Class
