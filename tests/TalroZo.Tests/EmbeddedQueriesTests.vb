Imports MilaLia.Core
Imports TalroZo.EXP_Pessoal_IGEFE

''' <summary>The queries the jobs load from TalroZo.dll (the IGeFE staff exports, the students' filter table,
''' the enrolments and grades export, the Unicard student lists).</summary>
Public Class EmbeddedQueriesTests

    <Fact>
    Public Sub EachQueryAJobLoadsIsEmbeddedInTalroZo()
        ' Each name is a resource the jobs load by name, so renaming or dropping one of these .sql
        ' resources fails here.
        For Each Nome In {
            "Q_CessacaoFuncoes", "Q_CessacaoFuncoes_ComListaPKs", "Q_Faltas", "Q_Faltas_ComListaPKs",
            "Q_Pessoal", "Q_PessoalAcaoFormac", "Q_PessoalAulasObservadas", "Q_PessoalAvalDesempMobiliza",
            "Q_PessoalAvalDesempenho", "Q_PessoalCargos", "Q_PessoalDescendentes", "Q_PessoalDescontos",
            "Q_PessoalEscaloes", "Q_PessoalEstagio", "Q_PessoalFormacHorasEscalao", "Q_PessoalHabilitacoes",
            "Q_PessoalSubFamiliar", "Q_PessoalSubstituicao", "Q_Pessoal_ComListaPKs", "Q_RubricasReqFundos",
            "Q_TempoServico", "Q_TempoServicoFaltas", "Q_TempoServicoSoPKs", "Q_TempoServico_ComListaPKs",
            "Q_Vencimentos", "Q_VencimentosAbonos", "Q_VencimentosAbonos2", "Q_VencimentosDescontos",
            "Q_VencimentosDescontosCGA", "Q_VencimentosDescontosSS", "Q_VencimentosProcessados", "Q_Vencimentos_ComListaPKs",
            "ExportacaoAlunos_Notas", "Unicard_EFA", "Unicard_IDs_EFA", "Unicard_IDs_PreCicloUm",
            "Unicard_IDs_Profissional", "Unicard_IDs_Recorrente", "Unicard_PreCicloUm", "Unicard_Profissional",
            "Unicard_Recorrente", "IdentMatriculaTurmaEFA", "IdentMatriculaTurmaProfissional", "IdentMatriculaTurmaRegular"}
            ' The resource is looked up in the assembly that defines FicheiroIGEFEService, with
            ' .sql added to the bare name. The case-insensitive SELECT check only shows that the
            ' text is a query.
            Assert.Contains("SELECT", EmbeddedResourceLoader.LoadEmbeddedText(GetType(FicheiroIGEFEService).Assembly, Nome & ".sql"), StringComparison.OrdinalIgnoreCase)
        Next
    End Sub

End Class
