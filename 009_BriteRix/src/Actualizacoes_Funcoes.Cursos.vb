Imports SubSonic

''' <summary>
''' The course scripts of the upgrade whose data no code holds: a course (Cursos.csv: the script's
''' name, the course's name, initial year, length, system and level), its subjects
''' (CursosDisciplinas.csv) and their modules (CursosModulos.csv), read from the data files
''' (DadosActualizacao); a script whose course has no row there does nothing.
''' </summary>
Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Creates the course that Cursos.csv gives for the script (created when missing, by
    ''' CriaNovoCurso's key) and, when it has no matrix yet, its plan; the course's key, or 0 when
    ''' the file has no row for the script.
    ''' </summary>
    Public Shared Function CriaCursoDoFicheiro(ByVal NomeProvider As String, ByVal Script As String) As Integer
        Dim curso As DataRow = DadosActualizacao.Linhas("Cursos.csv", "Script", Script).FirstOrDefault()
        If curso Is Nothing Then Return 0
        Dim Duracao As Integer = CInt(curso("Duracao"))
        Dim IDCurso As Integer = CriaNovoCurso(NomeProvider, 1, CStr(curso("Nome")), CInt(curso("AnoInicial")), Duracao,
                                               CInt(curso("FK_SistemaEnsino")), CInt(curso("FK_NivelEnsino")), New List(Of String), Nothing)
        ColocaPlanoDoFicheiro(NomeProvider, IDCurso, CStr(curso("Nome")), Duracao, 1)
        Return IDCurso
    End Function

    ''' <summary>
    ''' Gives a course with no matrix the plan CursosDisciplinas.csv holds under its name: each
    ''' subject (by key, else by name through CriaNovaDisciplina) a matrix row and one distribution
    ''' row per year of the course carrying the subject's hours (as ColocaDisciplinaNoCurso
    ''' distributes a professional course), and its modules of CursosModulos.csv (created by
    ''' internal code through CriaNovoModuloCurricular) linked to that matrix row.
    ''' </summary>
    Public Shared Sub ColocaPlanoDoFicheiro(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal NomeCurso As String, ByVal Duracao As Integer, ByVal IDEscola As Integer)
        If IDCurso = 0 Then Exit Sub
        If CInt(DadosActualizacao.Executa(NomeProvider, "SELECT COUNT(*) FROM C_MatrizCurricular WHERE FK_Curso = @Curso", "@Curso", IDCurso)) > 0 Then Exit Sub
        Dim modulos = DadosActualizacao.Linhas("CursosModulos.csv", "Curso", NomeCurso)
        For Each d As DataRow In DadosActualizacao.Linhas("CursosDisciplinas.csv", "Curso", NomeCurso)
            Dim IDDisciplina As Integer = If(CStr(d("FK_Disciplina")) <> "", CInt(d("FK_Disciplina")), CriaNovaDisciplina(CStr(d("NomeDisciplina")), CStr(d("Abreviatura"))))
            Dim Ordem As Integer = CInt(d("Ordem"))
            Dim Horas As Double = Val(d("CargaHoraria"))
            Dim IDMatriz As Integer = InsereDisciplinaNoPlano(NomeProvider, IDCurso, IDDisciplina, Ordem, Horas,
                If(CStr(d("FK_GrupoOpcaoDisciplinar")) <> "", CInt(d("FK_GrupoOpcaoDisciplinar")), -1),
                If(CStr(d("FK_ComponenteFormacao")) <> "", CInt(d("FK_ComponenteFormacao")), 0), Duracao, IDEscola)
            For Each m As DataRow In modulos.Where(Function(x) CStr(x("Ordem")) = CStr(d("Ordem")))
                Dim Interno As Integer = CInt(m("CodigoInterno"))
                CriaNovoModuloCurricular(CInt(m("Numero")), CStr(m("Codigo")), CStr(m("Designacao")), Val(m("CargaHoraria")), Interno)
                LigaModuloAoPlano(NomeProvider, IDMatriz, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(Interno))
            Next
        Next
    End Sub

    ''' <summary>
    ''' The course's matrix row of that subject and order, added when missing as ColocaDisciplinaNoCurso
    ''' adds one (no option group for -1, no external assessment, assessment type 2) with one
    ''' distribution row per year of the course carrying the subject's hours; its key.
    ''' </summary>
    Public Shared Function InsereDisciplinaNoPlano(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal IDDisciplina As Integer, ByVal Ordem As Integer, ByVal Horas As Double,
                                                   ByVal IDGrupoOpcaoDisciplinar As Integer, ByVal IDCompFormacao As Integer, ByVal Duracao As Integer, ByVal IDEscola As Integer) As Integer
        Dim IDMatriz As Integer = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, IDCurso, IDDisciplina, Ordem)
        If IDMatriz <> 0 Then Return IDMatriz
        IDMatriz = CInt(DadosActualizacao.Executa(NomeProvider,
            "INSERT INTO C_MatrizCurricular (FK_Curso, Ordem, CargaHorariaTotal, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_ComponenteFormacao, TemAvaliacaoExterna, FK_TipoAvaliacao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
            "VALUES (@Curso, @Ordem, @Horas, @Disciplina, @Grupo, @Componente, 0, 2, GETDATE(), 'INOVAR', GETDATE(), 'INOVAR'); SELECT CAST(SCOPE_IDENTITY() AS INT)",
            "@Curso", IDCurso, "@Ordem", Ordem, "@Horas", Horas, "@Disciplina", IDDisciplina,
            "@Grupo", If(IDGrupoOpcaoDisciplinar = -1, CObj(DBNull.Value), CObj(IDGrupoOpcaoDisciplinar)), "@Componente", IDCompFormacao))
        For Ano As Integer = 1 To Math.Max(Duracao, 1)
            DadosActualizacao.Executa(NomeProvider,
                "INSERT INTO C_DistribuicaoCurricular (FK_MatrizCurricular, Ano, Ordem, CargaHorariaMaxima, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
                "VALUES (@Matriz, @Ano, @Ordem, @Horas, @Escola, GETDATE(), 'INOVAR', GETDATE(), 'INOVAR')",
                "@Matriz", IDMatriz, "@Ano", Ano, "@Ordem", Ordem, "@Horas", Horas, "@Escola", IDEscola)
        Next
        Return IDMatriz
    End Function

    ''' <summary>Links the module to the matrix row (C_ModuloDisciplina) unless it is linked already or is 0 (not found).</summary>
    Public Shared Sub LigaModuloAoPlano(ByVal NomeProvider As String, ByVal IDMatriz As Integer, ByVal IDModulo As Integer)
        If IDMatriz = 0 OrElse IDModulo = 0 Then Exit Sub
        DadosActualizacao.Executa(NomeProvider,
            "IF NOT EXISTS (SELECT 1 FROM C_ModuloDisciplina WHERE FK_MatrizCurricular = @Matriz AND FK_ModuloCurricular = @Modulo) " &
            "INSERT INTO C_ModuloDisciplina (FK_ModuloCurricular, FK_MatrizCurricular, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) VALUES (@Modulo, @Matriz, GETDATE(), 'INOVAR', GETDATE(), 'INOVAR')",
            "@Matriz", IDMatriz, "@Modulo", IDModulo)
    End Sub

    ''' <summary>
    ''' The key of the course of that name, created when there is none with the values the
    ''' professional courses' scripts give (10th year, 3 years, system 2, level 5, school 1, as
    ''' CriaNovoCursoInstrumentistaSoproPercursao) and no plan; its plan is then
    ''' VerificaCursoSemMatrizCurricular's.
    ''' </summary>
    Public Shared Function CriaNovoCurso(ByVal Nome As String) As Integer
        Dim existente As Object = DadosActualizacao.Executa("SubSonicProvider", "SELECT MIN(PK_Curso) FROM C_Curso WHERE Nome = @Nome", "@Nome", Nome)
        If existente IsNot Nothing AndAlso existente IsNot DBNull.Value Then Return CInt(existente)
        Return CriaNovoCurso("SubSonicProvider", 1, Nome, 10, 3, 2, 5, New List(Of String), Nothing)
    End Function

    Public Shared Sub CriaNovoCursoTecnicoOrganizacaoEventos(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoOrganizacaoEventos")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoQuimicaIndustrial(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoQuimicaIndustrial")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoProteccaoCivil(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoProteccaoCivil")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoGestao(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoGestao")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoAuxiliarSaude(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoAuxiliarSaude")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoApoioGestaoDesportiva(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoApoioGestaoDesportiva")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoBancaSeguros20052006(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoBancaSeguros20052006")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoTurismoAmbientalRural(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoTurismoAmbientalRural")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoComercio(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoComercio")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoCantariaArtistica(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoCantariaArtistica")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoRecepcao(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoRecepcao")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoGestaoEquina(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoGestaoEquina")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoAdministracaoNaval(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoAdministracaoNaval")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoSecretariado(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoSecretariado")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoBancaSeguros20112012(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoBancaSeguros20112012")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoMarketing(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoMarketing")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoInformaticaGestao(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoInformaticaGestao")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoContabilidade(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoContabilidade")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoOpticaOcular(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoOpticaOcular")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoGestaoDesportiva(ByVal NomeProvider As String)
        CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoGestaoDesportiva")
    End Sub

    ''' <summary>
    ''' "Criar a DC aos Cursos Criados": each matrix row of the Organização de Eventos course (the
    ''' course of CriaNovoCursoTecnicoOrganizacaoEventos in Cursos.csv) with no distribution gets one
    ''' distribution row per year of the course carrying the subject's hours, as
    ''' ColocaDisciplinaNoCurso distributes.
    ''' </summary>
    Public Shared Sub VerificaDistribuicaoCurricularCursoTecnicoOrgEventos(ByVal NomeProvider As String)
        Dim curso As DataRow = DadosActualizacao.Linhas("Cursos.csv", "Script", "CriaNovoCursoTecnicoOrganizacaoEventos").FirstOrDefault()
        If curso Is Nothing Then Exit Sub
        For Ano As Integer = 1 To Math.Max(CInt(curso("Duracao")), 1)
            DadosActualizacao.Executa(NomeProvider,
                "INSERT INTO C_DistribuicaoCurricular (FK_MatrizCurricular, Ano, Ordem, CargaHorariaMaxima, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
                "SELECT M.PK_MatrizCurricular, @Ano, M.Ordem, M.CargaHorariaTotal, 1, GETDATE(), 'INOVAR', GETDATE(), 'INOVAR' FROM C_MatrizCurricular M INNER JOIN C_Curso C ON C.PK_Curso = M.FK_Curso " &
                "WHERE C.Nome = @Nome AND C.AnoInicial = @AnoInicial AND C.Duracao = @Duracao AND NOT EXISTS (SELECT 1 FROM C_DistribuicaoCurricular D WHERE D.FK_MatrizCurricular = M.PK_MatrizCurricular AND D.Ano = @Ano)",
                "@Ano", Ano, "@Nome", CStr(curso("Nome")), "@AnoInicial", CInt(curso("AnoInicial")), "@Duracao", CInt(curso("Duracao")))
        Next
    End Sub

    ''' <summary>
    ''' Inserts into their matrices the modules that ModulosEmFalta.csv lists for the check
    ''' (InsereModuloComMatriz's arguments; the module by its internal code, else by designation
    ''' and code).
    ''' </summary>
    Public Shared Sub InsereModulosEmFalta(ByVal Verificacao As String)
        For Each m As DataRow In DadosActualizacao.Linhas("ModulosEmFalta.csv", "Verificacao", Verificacao)
            Dim IDModulo As Integer = If(CStr(m("CodigoInterno")) <> "", Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(CInt(m("CodigoInterno"))), 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(CInt(m("FK_MatrizCurricular")), CInt(m("Numero")), CStr(m("Codigo")), CStr(m("Designacao")), Val(m("CargaHoraria")),
                                                        If(CStr(m("NaoEditavel")) <> "", CInt(m("NaoEditavel")), 1), IDModulo)
        Next
    End Sub

    Public Shared Sub VerificaModulosFaltamCursoTecnicoVendas()
        InsereModulosEmFalta("VerificaModulosFaltamCursoTecnicoVendas")
    End Sub
    Public Shared Sub VerificaModulosFaltamCursoAnimadorSocioCultural()
        InsereModulosEmFalta("VerificaModulosFaltamCursoAnimadorSocioCultural")
    End Sub
    Public Shared Sub VerificaModulosFaltamCursoTecnicoTurismo()
        InsereModulosEmFalta("VerificaModulosFaltamCursoTecnicoTurismo")
    End Sub
    Public Shared Sub VerificaModulosFaltamCursoTecnicoMultimedia()
        InsereModulosEmFalta("VerificaModulosFaltamCursoTecnicoMultimedia")
    End Sub
    Public Shared Sub VerificaModulosFaltamCursoTecnicoContabilidade()
        InsereModulosEmFalta("VerificaModulosFaltamCursoTecnicoContabilidade")
    End Sub
    Public Shared Sub VerificaModulosFaltamCursoTecnicoComercio()
        InsereModulosEmFalta("VerificaModulosFaltamCursoTecnicoComercio")
    End Sub
    Public Shared Sub VerificaModulosFaltamCursoHigieneSegurancaTrabalho()
        InsereModulosEmFalta("VerificaModulosFaltamCursoHigieneSegurancaTrabalho")
    End Sub

    ''' <summary>
    ''' Sets on the modules that ModulosCorrigidos.csv lists for the correction (by internal code)
    ''' the number, code, designation and hours given there (an empty value keeps the module's).
    ''' </summary>
    Public Shared Sub CorrigeModulosDoFicheiro(ByVal NomeProvider As String, ByVal Correccao As String)
        For Each m As DataRow In DadosActualizacao.Linhas("ModulosCorrigidos.csv", "Correccao", Correccao)
            Dim vazioNulo = Function(c As String) If(CStr(m(c)) = "", CObj(DBNull.Value), CObj(CStr(m(c))))
            DadosActualizacao.Executa(NomeProvider,
                "UPDATE C_ModuloCurricular SET Numero = ISNULL(@Numero, Numero), Codigo = ISNULL(@Codigo, Codigo), Designacao = ISNULL(@Designacao, Designacao), CargaHoraria = ISNULL(@Carga, CargaHoraria), ModifiedOn = GETDATE(), ModifiedBy = 'INOVAR' WHERE CodigoInterno = @Interno",
                "@Numero", If(CStr(m("Numero")) = "", CObj(DBNull.Value), CObj(CInt(m("Numero")))), "@Codigo", vazioNulo("Codigo"), "@Designacao", vazioNulo("Designacao"),
                "@Carga", If(CStr(m("CargaHoraria")) = "", CObj(DBNull.Value), CObj(Val(m("CargaHoraria")))), "@Interno", CInt(m("CodigoInterno")))
        Next
    End Sub

    Public Shared Sub CorrigeModulosTecnicoEnergiasRenovaveis_SistemasEolicos_PraticasOficinais(ByVal NomeProvider As String)
        CorrigeModulosDoFicheiro(NomeProvider, "CorrigeModulosTecnicoEnergiasRenovaveis_SistemasEolicos_PraticasOficinais")
    End Sub
    Public Shared Sub CorrigeModulosTecnicoEnergiasRenovaveis_SistemasBioenergias_PraticasOficinais(ByVal NomeProvider As String)
        CorrigeModulosDoFicheiro(NomeProvider, "CorrigeModulosTecnicoEnergiasRenovaveis_SistemasBioenergias_PraticasOficinais")
    End Sub
    Public Shared Sub CorrigeModulosTecnicoInformaticaGestao_OrganizacaoEmpresas(ByVal NomeProvider As String)
        CorrigeModulosDoFicheiro(NomeProvider, "CorrigeModulosTecnicoInformaticaGestao_OrganizacaoEmpresas")
    End Sub

    ''' <summary>Gives the course of that key its name.</summary>
    Public Shared Sub CorrigeNomeCurso(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal Nome As String)
        DadosActualizacao.Executa(NomeProvider, "UPDATE C_Curso SET Nome = @Nome, ModifiedOn = GETDATE(), ModifiedBy = 'INOVAR' WHERE PK_Curso = @Curso", "@Nome", Nome, "@Curso", IDCurso)
    End Sub

    ''' <summary>Renames the courses named NomeAntigo to NomeNovo.</summary>
    Public Shared Sub CorrigeNomeCurso(ByVal NomeProvider As String, ByVal NomeAntigo As String, ByVal NomeNovo As String)
        DadosActualizacao.Executa(NomeProvider, "UPDATE C_Curso SET Nome = @Novo, ModifiedOn = GETDATE(), ModifiedBy = 'INOVAR' WHERE Nome = @Antigo", "@Novo", NomeNovo, "@Antigo", NomeAntigo)
    End Sub

    ''' <summary>Gives the management body of that key (D_OrgaoGestao) its description.</summary>
    Public Shared Sub AlteraNomeOrgaoGestao(ByVal NomeProvider As String, ByVal IDOrgao As Integer, ByVal Descricao As String)
        DadosActualizacao.Executa(NomeProvider, "UPDATE D_OrgaoGestao SET Descricao = @Descricao WHERE PK_OrgaoGestao = @Orgao", "@Descricao", Descricao, "@Orgao", IDOrgao)
    End Sub

End Class
