Imports SubSonic

''' <summary>
''' Steps of the upgrade (DAL.ActualizacaoService.FazActualizacoes) written from their calls, names
''' and the comments beside them; their SQL takes its values as parameters.
''' </summary>
Partial Public Class Actualizacoes_Funcoes2

    ''' <summary>Gives the module of that key its code and number (order), in the catalogue and in its distributions, as RectificaCodigoOrdemModulo does by internal code.</summary>
    Public Shared Sub AlteraCodigoOrdemModulos(ByVal IDModulo As Integer, ByVal Codigo As String, ByVal Numero As Integer)
        DadosActualizacao.Executa("SubSonicProvider", "UPDATE C_ModuloCurricular SET Codigo = @Codigo, Numero = @Numero WHERE PK_ModuloCurricular = @Modulo; " &
                                  "UPDATE M_DistribuicaoModulo SET Numero = @Numero WHERE FK_ModuloCurricular = @Modulo",
                                  "@Codigo", Codigo, "@Numero", Numero, "@Modulo", IDModulo)
    End Sub

    ''' <summary>
    ''' "O total de horas da disciplina ... passa a HorasDepois e não a HorasAntes": the subject's
    ''' matrix rows (in every course) with HorasAntes, and their yearly distribution rows, take HorasDepois.
    ''' </summary>
    Public Shared Sub MudaTotalHorasDisciplinaDaMatriz(ByVal IDDisciplina As Integer, ByVal HorasAntes As Double, ByVal HorasDepois As Double)
        DadosActualizacao.Executa("SubSonicProvider",
            "UPDATE D SET CargaHorariaMaxima = @Depois FROM C_DistribuicaoCurricular D INNER JOIN C_MatrizCurricular M ON M.PK_MatrizCurricular = D.FK_MatrizCurricular " &
            "WHERE M.FK_Disciplina = @Disciplina AND M.CargaHorariaTotal = @Antes AND D.CargaHorariaMaxima = @Antes; " &
            "UPDATE C_MatrizCurricular SET CargaHorariaTotal = @Depois WHERE FK_Disciplina = @Disciplina AND CargaHorariaTotal = @Antes",
            "@Depois", HorasDepois, "@Antes", HorasAntes, "@Disciplina", IDDisciplina)
    End Sub

    ''' <summary>
    ''' The course's matrix rows whose subject does not exist (the comment at its call lists the
    ''' subjects the course lacks) lose their module links.
    ''' </summary>
    Public Shared Sub VerificaModulosNaoExistemDisciplinas(ByVal IDCurso As Integer)
        DadosActualizacao.Executa("SubSonicProvider",
            "DELETE L FROM C_ModuloDisciplina L INNER JOIN C_MatrizCurricular M ON M.PK_MatrizCurricular = L.FK_MatrizCurricular " &
            "WHERE M.FK_Curso = @Curso AND NOT EXISTS (SELECT 1 FROM C_Disciplina D WHERE D.PK_Disciplina = M.FK_Disciplina)",
            "@Curso", IDCurso)
    End Sub

    ''' <summary>
    ''' A course with no matrix gets, for that school, the plan that CursosDisciplinas.csv holds
    ''' under its name (Actualizacoes_Funcoes.ColocaPlanoDoFicheiro); none there: it stays as it is.
    ''' </summary>
    Public Shared Sub VerificaCursoSemMatrizCurricular(ByVal IDCurso As Integer, ByVal IDEscola As Integer)
        Dim t As DataTable = DadosActualizacao.Consulta("SubSonicProvider", "SELECT Nome, Duracao FROM C_Curso WHERE PK_Curso = @Curso", "@Curso", IDCurso)
        If t.Rows.Count = 0 Then Exit Sub
        Dim curso As DataRow = t.Rows(0)
        Actualizacoes_Funcoes.ColocaPlanoDoFicheiro("SubSonicProvider", IDCurso, curso("Nome").ToString(), If(IsDBNull(curso("Duracao")), 3, CInt(curso("Duracao"))), IDEscola)
    End Sub

    Public Shared Sub VerificaModulosFaltamLinguasCursoSecretariado()
        Actualizacoes_Funcoes.InsereModulosEmFalta("VerificaModulosFaltamLinguasCursoSecretariado")
    End Sub

    ''' <summary>
    ''' An enrolment line that holds the same module (distribution) more than once keeps one row:
    ''' the one with the highest grade, on a tie the first recorded.
    ''' </summary>
    Public Shared Sub RectificaSituacaoLinhaMatriculaModulosRepetidos()
        DadosActualizacao.Executa("SubSonicProvider",
            "WITH R AS (SELECT PK_LinhaMatriculaModulo, ROW_NUMBER() OVER (PARTITION BY FK_LinhaMatricula, FK_DistribuicaoModulo ORDER BY ISNULL(Nota, -1) DESC, PK_LinhaMatriculaModulo) AS N FROM M_LinhaMatriculaModulo) " &
            "DELETE FROM M_LinhaMatriculaModulo WHERE PK_LinhaMatriculaModulo IN (SELECT PK_LinhaMatriculaModulo FROM R WHERE N > 1)")
    End Sub

    ''' <summary>The description of D_SAE with that key, added with it when missing (InsereSAEs adds the first three).</summary>
    Public Shared Sub CriaNovaDescricaoSAE(ByVal NomeProvider As String, ByVal IDSAE As Integer, ByVal Descricao As String)
        DadosActualizacao.Executa(NomeProvider,
            "IF NOT EXISTS (SELECT 1 FROM D_SAE WHERE PK_SAE = @ID) BEGIN SET IDENTITY_INSERT D_SAE ON; INSERT INTO D_SAE (PK_SAE, Descricao) VALUES (@ID, @Descricao); SET IDENTITY_INSERT D_SAE OFF END",
            "@ID", IDSAE, "@Descricao", Descricao)
    End Sub

    ''' <summary>The management body of D_OrgaoGestao with that key, added with it when missing (InsereOrgaos adds the first ones).</summary>
    Public Shared Sub CriaNovoOrgaoGestao(ByVal NomeProvider As String, ByVal IDOrgao As String, ByVal Descricao As String)
        DadosActualizacao.Executa(NomeProvider,
            "IF NOT EXISTS (SELECT 1 FROM D_OrgaoGestao WHERE PK_OrgaoGestao = @ID) BEGIN SET IDENTITY_INSERT D_OrgaoGestao ON; INSERT INTO D_OrgaoGestao (PK_OrgaoGestao, Descricao) VALUES (@ID, @Descricao); SET IDENTITY_INSERT D_OrgaoGestao OFF END",
            "@ID", CInt(IDOrgao), "@Descricao", Descricao)
    End Sub

    ''' <summary>
    ''' Fills the start (Inicio) or end time of the teachers' summaries still without one from their
    ''' lesson time (FK_TempoLectivo, D_AnoLectivoTempoLectivo's HoraInicio / HoraTermo).
    ''' </summary>
    Public Shared Sub ColocaHorasNosSumarios(ByVal Inicio As Boolean)
        Dim campo As String = If(Inicio, "HoraInicio", "HoraFim")
        Dim origem As String = If(Inicio, "HoraInicio", "HoraTermo")
        DadosActualizacao.Executa("SubSonicProvider",
            "UPDATE S SET " & campo & " = T." & origem & " FROM P_ProfessorSumario S INNER JOIN D_AnoLectivoTempoLectivo T ON T.PK_AnoLectivoTempoLectivo = S.FK_TempoLectivo " &
            "WHERE ISNULL(S." & campo & ", '') = '' AND T." & origem & " IS NOT NULL")
    End Sub

    ''' <summary>
    ''' The class of each class director's ("DT") and course director's ("DC") summary without one:
    ''' the class of that school year whose director (FK_ProfessorDirectorTurma / FK_ProfessorDirectorCurso)
    ''' is the summary's teacher, as ImpressoesService joins them.
    ''' </summary>
    Public Shared Sub ColocaFKTurmaSumariosDTDC(ByVal NomeProvider As String)
        DadosActualizacao.Executa(NomeProvider,
            "UPDATE S SET FK_Turma = (SELECT MIN(T.PK_Turma) FROM M_Turma T WHERE T.AnoLectivo = S.AnoLectivo AND " &
            "((S.TipoSumario = 'DT' AND T.FK_ProfessorDirectorTurma = S.FK_Professor) OR (S.TipoSumario = 'DC' AND T.FK_ProfessorDirectorCurso = S.FK_Professor))) " &
            "FROM P_SumarioDTurmaDCurso S WHERE ISNULL(S.FK_Turma, 0) = 0 AND S.TipoSumario IN ('DT', 'DC')")
        DadosActualizacao.Executa(NomeProvider, "UPDATE P_SumarioDTurmaDCurso SET FK_Turma = 0 WHERE FK_Turma IS NULL")
    End Sub

    ''' <summary>Each recovery exam without a recovery period takes the first period of its school year (D_EpocasRecuperacao.Ano).</summary>
    Public Shared Sub ColocaFKEpocaRecuperacao(ByVal NomeProvider As String)
        DadosActualizacao.Executa(NomeProvider,
            "UPDATE P SET FK_EpocaRecuperacao = ISNULL((SELECT MIN(E.PK_EpocaRecuperacao) FROM D_EpocasRecuperacao E WHERE E.Ano = P.AnoLectivo), 0) " &
            "FROM M_ProvaRecuperacao P WHERE ISNULL(P.FK_EpocaRecuperacao, 0) = 0")
    End Sub

    ''' <summary>
    ''' The recovery periods of a new D_EpocasRecuperacao: one per school year of D_AnoLectivo (its
    ''' school, year, name and state), named by the year, so that the existing exams have one.
    ''' </summary>
    Public Shared Sub CriaRegistosEpocaRecuperacao(ByVal NomeProvider As String)
        DadosActualizacao.Executa(NomeProvider,
            "INSERT INTO D_EpocasRecuperacao (FK_Escola, Ano, AnoLectivo, NomeEpoca, Activo, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
            "SELECT A.FK_Escola, A.Ano, A.AnoLectivo, A.AnoLectivo, A.Activo, GETDATE(), 'INOVAR', GETDATE(), 'INOVAR' FROM D_AnoLectivo A " &
            "WHERE NOT EXISTS (SELECT 1 FROM D_EpocasRecuperacao E WHERE E.Ano = A.Ano AND ISNULL(E.FK_Escola, 0) = ISNULL(A.FK_Escola, 0))")
    End Sub

    ''' <summary>
    ''' The protocols of a new D_Protocolos: one per company that has protocol clauses
    ''' (D_ProtocoloEmpresa), named by the company (D_Empresas.DesignacaoSocial); its clauses then
    ''' point at it where D_ProtocoloEmpresa has FK_Protocolo.
    ''' </summary>
    Public Shared Sub CriaProtocolos(ByVal NomeProvider As String)
        DadosActualizacao.Executa(NomeProvider,
            "INSERT INTO D_Protocolos (FK_Empresa, Protocolo, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
            "SELECT E.PK_Empresa, E.DesignacaoSocial, GETDATE(), 'INOVAR', GETDATE(), 'INOVAR' FROM D_Empresas E " &
            "WHERE E.PK_Empresa IN (SELECT FK_Empresa FROM D_ProtocoloEmpresa) AND NOT EXISTS (SELECT 1 FROM D_Protocolos P WHERE P.FK_Empresa = E.PK_Empresa)")
        If Actualizacoes_Funcoes.VerificaExisteCampoTabela("D_ProtocoloEmpresa", "FK_Protocolo", NomeProvider) Then
            DadosActualizacao.Executa(NomeProvider,
                "UPDATE C SET FK_Protocolo = P.PK_Protocolo FROM D_ProtocoloEmpresa C INNER JOIN D_Protocolos P ON P.FK_Empresa = C.FK_Empresa WHERE ISNULL(C.FK_Protocolo, 0) = 0")
        End If
    End Sub

End Class
