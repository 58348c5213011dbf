Namespace DAL
''' <summary>
''' Holds database table names as Shared String fields, so callers read them through the type
''' without creating an instance; for example, Tables.Matricula yields "M_Matricula". The fields are
''' Shared but not ReadOnly or Const, so an assignment anywhere in the process changes the name that
''' every later reader gets. Each value starts with a prefix before the underscore, and the fields
''' are grouped by that prefix. Within a group they mostly run in alphabetical order of the value.
''' </summary>
Public Structure Tables
    ''' <summary>
    ''' A Visual Basic Structure must declare at least one instance member variable or event, and
    ''' every other member here is Shared, so this field is what lets the type compile. Nothing in
    ''' this structure reads or sets it, and each copy of the structure carries its own value,
    ''' starting at zero.
    ''' </summary>
    Public x As Integer
    ''' <summary>
    ''' The A_ group starts here. Each value already carries its prefix while the field name leaves
    ''' it out, so Tables.FichaAlunoApoio returns "A_FichaAlunoApoio" and needs nothing added.
    ''' </summary>
    Public Shared FichaAlunoApoio As String = "A_FichaAlunoApoio"
    Public Shared SumarioApoioApagado As String = "A_SumarioApoioApagado"
    Public Shared SumarioApoioIndividual As String = "A_SumarioApoioIndividual"
    Public Shared SumarioFaltaApoioIndividual As String = "A_SumarioFaltaApoioIndividual"
    ''' <summary>
    ''' The C_ group starts here. Several entries come in pairs where the second adds WinGA or MISI
    ''' to both the field name and the value, such as Curso with "C_Curso" and CursoWinGA with
    ''' "C_CursoWinGA", so each pair names two separate tables.
    ''' </summary>
    Public Shared AreaFormacao As String = "C_AreaFormacao"
    Public Shared AreaFormacaoMISI As String = "C_AreaFormacaoMISI"
    Public Shared ComponenteFormacao As String = "C_ComponenteFormacao"
    Public Shared ComponenteFormacaoWinGA As String = "C_ComponenteFormacaoWinGA"
    Public Shared Curso As String = "C_Curso"
    Public Shared CursoContratoFormacao As String = "C_CursoContratoFormacao"
    Public Shared CursoWinGA As String = "C_CursoWinGA"
    Public Shared Disciplina As String = "C_Disciplina"
    Public Shared DisciplinaWinGA As String = "C_DisciplinaWinGA"
    Public Shared DistribuicaoCurricular As String = "C_DistribuicaoCurricular"
    Public Shared GrupoOpcaoDisciplinar As String = "C_GrupoOpcaoDisciplinar"
    Public Shared GrupoOpcaoDisciplinarWinGA As String = "C_GrupoOpcaoDisciplinarWinGA"
    Public Shared MatrizCurricular As String = "C_MatrizCurricular"
    Public Shared ModuloCurricular As String = "C_ModuloCurricular"
    Public Shared ModuloCurricularWinGA As String = "C_ModuloCurricularWinGA"
    Public Shared ModuloDisciplina As String = "C_ModuloDisciplina"
    Public Shared NivelEnsino As String = "C_NivelEnsino"
    Public Shared NumeroInternoENE As String = "C_NumeroInternoENE"
    Public Shared SistemaEnsino As String = "C_SistemaEnsino"
    Public Shared TipoAvaliacao As String = "C_TipoAvaliacao"
    Public Shared TipologiaCurso As String = "C_TipologiaCurso"
    ''' <summary>
    ''' The D_ group starts here and is the largest. A value is not always the field name plus the
    ''' prefix: some values add a plural ending or change letter case. When matching a table, look
    ''' up the value, not the name.
    ''' </summary>
    Public Shared AccoesFormacaoMISI As String = "D_AccoesFormacaoMISI"
    Public Shared ActividadesCurricularesMISI As String = "D_ActividadesCurricularesMISI"
    Public Shared AgrupamentosMISI As String = "D_AgrupamentosMISI"
    Public Shared AnoLectivo As String = "D_AnoLectivo"
    Public Shared AnoLectivoTempoLectivo As String = "D_AnoLectivoTempoLectivo"
    Public Shared ApagouFaltaAluno As String = "D_ApagouFaltaAluno"
    Public Shared ArquivoIdentificacao As String = "D_ArquivoIdentificacao"
    Public Shared AvaliacaoQualitativa As String = "D_AvaliacaoQualitativa"
    Public Shared Averbamento As String = "D_Averbamento"
    ''' <summary>
    ''' The field Cae maps to "D_CAE" in upper case. Dre and Sae below do the same.
    ''' </summary>
    Public Shared Cae As String = "D_CAE"
    Public Shared CalendarioEpocaRecuperacao As String = "D_CalendarioEpocaRecuperacao"
    Public Shared CentroRecursosEducativosMISI As String = "D_CentroRecursosEducativosMISI"
    Public Shared ClasseProfissaoMISI As String = "D_ClasseProfissaoMISI"
    Public Shared ConcelhosMISI As String = "D_ConcelhosMISI"
    Public Shared Configuracao As String = "D_Configuracao"
    Public Shared ConfiguracaoImpressaoRelatorio As String = "D_ConfiguracaoImpressaoRelatorio"
    ''' <summary>
    ''' Here the value gains a trailing s: ControloAcesso holds "D_ControloAcessos". Empresa,
    ''' GamaIP, Protocolo and CursosENE follow the same pattern.
    ''' </summary>
    Public Shared ControloAcesso As String = "D_ControloAcessos"
    Public Shared CronogramaPAP As String = "D_CronogramaPAP"
    Public Shared CursosCEF_Efa_Prof_Memisi As String = "D_CursosCEF_EFA_Prof_MEMISI"
    Public Shared CursosENE As String = "D_CursosENES"
    Public Shared DisciplinasMISI As String = "D_DisciplinasMISI"
    Public Shared DistritosMISI As String = "D_DistritosMISI"
    Public Shared Dre As String = "D_DRE"
    Public Shared Empresa As String = "D_Empresas"
    Public Shared EncarregadoEducacao As String = "D_EncarregadoEducacao"
    Public Shared EpocasRecuperacao As String = "D_EpocasRecuperacao"
    Public Shared Escola As String = "D_Escola"
    Public Shared EscolaAutonomiaMISI As String = "D_EscolaAutonomiaMISI"
    Public Shared EscolaCaracterizacaoMISI As String = "D_EscolaCaracterizacaoMISI"
    Public Shared EscolaContratoMISI As String = "D_EscolaContratoMISI"
    Public Shared EscolaEntidadeElementosMISI As String = "D_EscolaEntidadeElementosMISI"
    Public Shared EscolaParalelismoMISI As String = "D_EscolaParalelismoMISI"
    Public Shared EscolasMISI As String = "D_EscolasMISI"
    Public Shared EscolasPrivadoMISI As String = "D_EscolasPrivadoMISI"
    ''' <summary>
    ''' The field name is singular but the value is plural, "D_EstatutoAlunoMesesBloqueados".
    ''' Renaming a field breaks its callers at compile time. Editing the string changes the table
    ''' every caller uses, with no compile error.
    ''' </summary>
    Public Shared EstatutoAlunoMesesBloqueado As String = "D_EstatutoAlunoMesesBloqueados"
    Public Shared ExportacaoMISI As String = "D_ExportacaoMISI"
    Public Shared FormacaoAcademicaMISI As String = "D_FormacaoAcademicaMISI"
    Public Shared FreguesiasMISI As String = "D_FreguesiasMISI"
    Public Shared GamaIP As String = "D_GamaIPs"
    Public Shared InteracaoSIGELOG As String = "D_InteracaoSIGELOG"
    Public Shared Licenca As String = "D_Licenca"
    Public Shared LicencaWeb As String = "D_LicencaWeb"
    Public Shared Log As String = "D_Log"
    Public Shared MapaApuramentoMISI As String = "D_MapaApuramentoMISI"
    Public Shared MatriculasRecuperadasLinhaMatricLOG As String = "D_MatriculasRecuperadasLinhaMatricLOG"
    Public Shared MatriculasRecuperadasLOG As String = "D_MatriculasRecuperadasLOG"
    Public Shared MonitorEmpresa As String = "D_MonitorEmpresa"
    Public Shared MotivoDisciplinar As String = "D_MotivoDisciplinar"
    Public Shared NacionalidadeFSE As String = "D_NacionalidadeFSE"
    Public Shared NacionalidadeMISI As String = "D_NacionalidadeMISI"
    Public Shared NomeAnoEscolar As String = "D_NomeAnoEscolar"
    Public Shared OrgaoGestao As String = "D_OrgaoGestao"
    Public Shared ParentescoMISI As String = "D_ParentescoMISI"
    Public Shared PenaDisciplinar As String = "D_PenaDisciplinar"
    Public Shared Profissao_Misi_Apagada As String = "D_Profissao_MISI_Apagada"
    Public Shared ProfissaoMISI As String = "D_ProfissaoMISI"
    Public Shared ProfissoesExemplosMISI As String = "D_ProfissoesExemplosMISI"
    Public Shared ProtocoloEmpresa As String = "D_ProtocoloEmpresa"
    Public Shared Protocolo As String = "D_Protocolos"
    Public Shared RegulamentoFCT As String = "D_RegulamentoFCT"
    Public Shared RegulamentoPAP As String = "D_RegulamentoPAP"
    Public Shared Sae As String = "D_SAE"
    Public Shared SistemaSaude As String = "D_SistemaSaude"
    Public Shared SituacaoEmpregoMISI As String = "D_SituacaoEmpregoMISI"
    Public Shared SituacaoMatricula As String = "D_SituacaoMatricula"
    Public Shared SituacaoMatriculaNivelEnsino As String = "D_SituacaoMatriculaNivelEnsino"
    ''' <summary>
    ''' TipoAbonoFamilium holds "D_TipoAbonoFamilia", so the field name and the table name end
    ''' differently. The string is the table name; the field name is only how code reaches it.
    ''' </summary>
    Public Shared TipoAbonoFamilium As String = "D_TipoAbonoFamilia"
    Public Shared TipoAvaliacaoQualitativa As String = "D_TipoAvaliacaoQualitativa"
    Public Shared TipoContratoMEMISI As String = "D_TipoContratoMEMISI"
    ''' <summary>
    ''' TipoFaltum holds "D_TipoFalta". LinhaMatriculaFaltum and TempoTipoFaltum in the M_ group use
    ''' the same naming.
    ''' </summary>
    Public Shared TipoFaltum As String = "D_TipoFalta"
    Public Shared TipologiaEscolaMISI As String = "D_TipologiaEscolaMISI"
    Public Shared TipoSumario As String = "D_TipoSumario"
    Public Shared TipoTransporte As String = "D_TipoTransporte"
    Public Shared TipoVacina As String = "D_TipoVacina"
    Public Shared TotalTurmasMISI As String = "D_TotalTurmasMISI"
    Public Shared Versao As String = "D_Versao"
    Public Shared VersaoWeb As String = "D_VersaoWeb"
    ''' <summary>
    ''' The H_ group has four entries. HorarioData and HorarioProfessore both gain a trailing s in
    ''' their values.
    ''' </summary>
    Public Shared CorrespondenciasHorariosProfissional As String = "H_CorrespondenciasHorariosProfissional"
    Public Shared HorarioData As String = "H_HorarioDatas"
    Public Shared HorarioProfessore As String = "H_HorarioProfessores"
    Public Shared Sala As String = "H_Sala"
    ''' <summary>
    ''' The M_ group starts here. Several entries share a stem and add a suffix, so
    ''' ActasDireccaoCurso, ActasDireccaoCursoOrdemTrabalho and ActasDireccaoCursoOutrosElemento
    ''' name three distinct tables. Choosing a field by a partial name can pick the wrong one.
    ''' </summary>
    Public Shared ActasDireccaoCurso As String = "M_ActasDireccaoCurso"
    Public Shared ActasDireccaoCursoOrdemTrabalho As String = "M_ActasDireccaoCursoOrdemTrabalhos"
    Public Shared ActasDireccaoCursoOutrosElemento As String = "M_ActasDireccaoCursoOutrosElementos"
    Public Shared ContratoAlunoEmpresa As String = "M_ContratoAlunoEmpresa"
    Public Shared DistribuicaoModulo As String = "M_DistribuicaoModulo"
    Public Shared EquipaPedagogicaActa As String = "M_EquipaPedagogicaActas"
    Public Shared EquipaPedagogicaActasOrdemTrabalho As String = "M_EquipaPedagogicaActasOrdemTrabalhos"
    Public Shared EquipaPedagogicaActasOutrosElemento As String = "M_EquipaPedagogicaActasOutrosElementos"
    Public Shared EquipaPedagogicaSintese As String = "M_EquipaPedagogicaSinteses"
    Public Shared EquipaPedagogicaSintesesAvaliacao As String = "M_EquipaPedagogicaSintesesAvaliacao"
    Public Shared EstatutoAlunoMedidasCorrectiva As String = "M_EstatutoAlunoMedidasCorrectivas"
    Public Shared EstatutoAlunoProvasRecuperacao As String = "M_EstatutoAlunoProvasRecuperacao"
    Public Shared EstatutoAlunoSumarioRecupera As String = "M_EstatutoAlunoSumarioRecupera"
    Public Shared FicheiroRegistoDisciplinar As String = "M_FicheiroRegistoDisciplinar"
    Public Shared Habilitacao As String = "M_Habilitacao"
    ''' <summary>
    ''' LinhaMatricula and the three fields after it that extend its name each map to their own M_
    ''' table. LinhaMatriculaModulo holds "M_LinhaMatriculaModulo", not a column of
    ''' "M_LinhaMatricula".
    ''' </summary>
    Public Shared LinhaMatricula As String = "M_LinhaMatricula"
    Public Shared LinhaMatriculaFaltum As String = "M_LinhaMatriculaFalta"
    Public Shared LinhaMatriculaModulo As String = "M_LinhaMatriculaModulo"
    Public Shared LinhaMatriculaRegistoAvaliacao As String = "M_LinhaMatriculaRegistoAvaliacao"
    Public Shared Matricula As String = "M_Matricula"
    Public Shared MatriculaAlunoAssiduidadeFCT As String = "M_MatriculaAlunoAssiduidadeFCT"
    Public Shared MatriculaAlunoFCT As String = "M_MatriculaAlunoFCT"
    Public Shared MatriculaAlunoPAP As String = "M_MatriculaAlunoPAP"
    Public Shared MatriculaAlunoPAPJuri As String = "M_MatriculaAlunoPAPJuri"
    Public Shared MatriculaAlunoPAPJuriActum As String = "M_MatriculaAlunoPAPJuriActa"
    Public Shared MatriculaComportamentoAluno As String = "M_MatriculaComportamentoAluno"
    ''' <summary>
    ''' MatriculaTransferida holds the singular "M_MatriculaTransferida", while its neighbours in
    ''' this group hold plural values such as "M_EquipaPedagogicaActas". Check each value on its
    ''' own.
    ''' </summary>
    Public Shared MatriculaTransferida As String = "M_MatriculaTransferida"
    Public Shared OfertaCurricular As String = "M_OfertaCurricular"
    Public Shared OfertaTurno As String = "M_OfertaTurno"
    Public Shared ProfessorTurno As String = "M_ProfessorTurno"
    Public Shared ProvaRecuperacao As String = "M_ProvaRecuperacao"
    Public Shared RegistoDisciplinar As String = "M_RegistoDisciplinar"
    Public Shared SumarioOrientadorAluno As String = "M_SumarioOrientadorAluno"
    Public Shared TempoTipoFaltum As String = "M_TempoTipoFalta"
    Public Shared Turma As String = "M_Turma"
    ''' <summary>
    ''' The P_ group starts here. Four fields below carry the M_ prefix even though they sit among
    ''' the P_ entries, so the position of a field in this list does not reliably give its prefix.
    ''' </summary>
    Public Shared GrupoAulasConjunta As String = "P_GrupoAulasConjuntas"
    Public Shared Professor As String = "P_Professor"
    Public Shared ProfessorAgenda As String = "P_ProfessorAgenda"
    Public Shared ProfessorCargaHorarium As String = "P_ProfessorCargaHoraria"
    Public Shared ProfessorSintese As String = "P_ProfessorSinteses"
    Public Shared ProfessorSintesesFalta As String = "P_ProfessorSintesesFaltas"
    Public Shared ProfessorSinteseIntercalar As String = "P_ProfessorSinteseIntercalar"
    Public Shared ProfessorSinteseFaltaIntercalar As String = "P_ProfessorSinteseFaltaIntercalar"
    ''' <summary>
    ''' Although listed after the P_ entries, this field and the next three carry the M_ prefix in
    ''' their values, for example "M_EquipaPedagSinteseIntercalar".
    ''' </summary>
    Public Shared EquipaPedagSinteseIntercalar As String = "M_EquipaPedagSinteseIntercalar"
    Public Shared EquipaPedagSinteseAvalIntercalar As String = "M_EquipaPedagSinteseAvalIntercalar"
    Public Shared LinhaMatricModuloHistorico As String = "M_LinhaMatricModuloHistorico"
    Public Shared ImportacaoPropostum As String = "M_ImportacaoProposta"
    ''' <summary>
    ''' The P_ entries resume here. ProfessorSumario, ProfessorSumarioApagado and
    ''' ProfessorSumarioLog share a stem but name three separate tables.
    ''' </summary>
    Public Shared ProfessorSumario As String = "P_ProfessorSumario"
    Public Shared ProfessorSumarioApagado As String = "P_ProfessorSumarioApagado"
    Public Shared ProfessorSumarioLog As String = "P_ProfessorSumarioLog"
    Public Shared SumarioDTurmaDCurso As String = "P_SumarioDTurmaDCurso"
    ''' <summary>
    ''' The RM_ group has four entries and a two-letter prefix. UtilizadoresApagado holds the plural
    ''' "RM_UtilizadoresApagados".
    ''' </summary>
    Public Shared Perfil As String = "RM_Perfil"
    Public Shared Utilizador As String = "RM_Utilizador"
    Public Shared UtilizadorEmPerfil As String = "RM_UtilizadorEmPerfil"
    Public Shared UtilizadoresApagado As String = "RM_UtilizadoresApagados"
    ''' <summary>
    ''' This is the last entry. Its value is entirely upper case, "T_CODIGOS_POSTAIS", unlike the
    ''' mixed-case names above. The field name keeps the same words but drops the final s.
    ''' </summary>
    Public Shared T_Codigos_Postai As String = "T_CODIGOS_POSTAIS"

End Structure
End Namespace
