' Brings a school database's schema and curriculum data up to date in one long, ordered pass.
' FazActualizacoes first runs a fixed list of table, column and catalogue corrections on every
' call. It then runs a chain of blocks; each one runs only when CheckVersaoBDJaExiste reports its
' version tag missing, and ends with GravaVersaoWeb recording that tag. The helper classes
' Actualizacoes_Funcoes, Actualizacoes_Funcoes2, Actualizacoes_Funcoes3 and Actualizacoes_MISI do
' the work against stores picked by SubSonic provider name. One Try around the whole body means
' the first exception ends the run, and that exception is only reported.
Imports MilaLia.Core.Extensions.Collections

Namespace DAL
Partial Public Class ActualizacaoService

    ''' <summary>
    ''' Runs the whole update sequence for one database. IDEscola is used only when recording
    ''' version tags. VersaoPrograma is recorded as a final tag after all the numbered blocks.
    ''' VersaoWeb is forwarded to many helpers and also picks how a failure is reported. CaminhoSite
    ''' reaches only the few checks that take a site path, so a desktop caller can leave it at its
    ''' default. Nothing is returned, so success and failure look alike to the caller apart from the
    ''' log entry or message box written on failure.
    ''' </summary>
    Public Sub FazActualizacoes(ByVal IDEscola As Integer, ByVal VersaoPrograma As String, Optional ByVal VersaoWeb As Boolean = False, Optional ByVal CaminhoSite As String = "")

        ' Everything up to the final version tag sits in this one Try, with no per-step handling.
        ' An exception from any helper skips every step after it in this call, and steps already
        ' done stay done. A versioned block cut short leaves its tag unrecorded, so it starts over
        ' from its first step on the next call.
        Try

            ' Start of the part that runs on every call, with no version guard. Each CriaTabela
            ' call names a table and the SubSonic provider whose store should hold it. Three
            ' provider names appear in this method: SubSonicProviderIdentificacao,
            ' SubSonicProvider and SubSonicProviderImagens. Because these lines repeat on every
            ' run, whatever CriaTabela does has to cope with the table already being there.
            Actualizacoes_Funcoes.CriaTabela("I_PreInscricaoAluno", "SubSonicProviderIdentificacao", VersaoWeb)

            ' From here the tables go to the SubSonicProvider store. The caller's VersaoWeb flag
            ' is passed through unchanged, unlike several later CriaTabela calls that hard-code
            ' False or True.
            Actualizacoes_Funcoes.CriaTabela("D_Escola", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_DRE", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_CAE", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_SAE", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_OrgaoGestao", "SubSonicProvider", VersaoWeb)

            ' The summary tables are created earlier in the sequence than the columns later added
            ' to them, for example FK_DistribuicaoModulo and HoraInicio on P_ProfessorSumario. On
            ' a database that lacks the table, the table step therefore comes before the column
            ' steps.
            Actualizacoes_Funcoes.CriaTabela("P_ProfessorSumario", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("P_ProfessorSinteses", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("P_ProfessorSintesesFaltas", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_AvaliacaoQualitativa", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_TipoAvaliacaoQualitativa", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_EquipaPedagogicaSinteses", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_EquipaPedagogicaSintesesAvaliacao", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_EquipaPedagogicaActas", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_EquipaPedagogicaActasOrdemTrabalhos", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_EquipaPedagogicaActasOutrosElementos", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("C_CursoContratoFormacao", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_Empresas", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_MonitorEmpresa", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_ProtocoloEmpresa", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_MatriculaAlunoFCT", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_ContratoAlunoEmpresa", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_SumarioOrientadorAluno", "SubSonicProvider", VersaoWeb)

            ' M_ProvaRecuperacao is created here, ahead of the FK_EpocaRecuperacao and FaltouProva
            ' columns added to it further down. Moving this call below those would have them aim
            ' at a table that a new database may not have yet.
            Actualizacoes_Funcoes.CriaTabela("M_ProvaRecuperacao", "SubSonicProvider", VersaoWeb)

            ' D_Versao, and a little further on D_VersaoWeb, are both created before the first
            ' CheckVersaoBDJaExiste call later in this method.
            Actualizacoes_Funcoes.CriaTabela("D_Versao", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("RM_Perfil", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("RM_Utilizador", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("RM_UtilizadorEmPerfil", "SubSonicProvider", VersaoWeb)

            ' P_SumarioDTurmaDCurso later receives a FK_Turma column and a FK_Professor_Deleted
            ' column. Creating the table first keeps that order on a database that lacks it.
            Actualizacoes_Funcoes.CriaTabela("P_SumarioDTurmaDCurso", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_MatriculaAlunoPAP", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_MatriculaAlunoPAPJuri", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_MatriculaTransferida", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_TipologiaEscolaMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_EstatutoAlunoMedidasCorrectivas", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_EstatutoAlunoProvasRecuperacao", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_EscolaCaracterizacaoMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_EscolaContratoMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_EscolaAutonomiaMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_EscolaParalelismoMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_EscolaEntidadeElementosMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_ExportacaoMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_CentroRecursosEducativosMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_AccoesFormacaoMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_ActividadesCurricularesMISI", "SubSonicProvider", VersaoWeb)

            ' D_MapaApuramentoMISI receives the NaoTemCantina and TotalRefeicoesEscalao columns
            ' later in the same unconditional section, after this table step.
            Actualizacoes_Funcoes.CriaTabela("D_MapaApuramentoMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_TotalTurmasMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_RegistoDisciplinar", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_MotivoDisciplinar", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_PenaDisciplinar", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_VersaoWeb", "SubSonicProvider", VersaoWeb)

            ' These two tables go to the SubSonicProviderImagens store, which is a separate store
            ' from the one holding most of the tables above.
            Actualizacoes_Funcoes.CriaTabela("DocumentosSumariosProfissional", "SubSonicProviderImagens", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("LogotiposRelatoriosProfissional", "SubSonicProviderImagens", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("RM_UtilizadoresApagados", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_Licenca", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_RegulamentoFCT", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_RegulamentoPAP", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_ActasDireccaoCurso", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_ActasDireccaoCursoOrdemTrabalhos", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("M_ActasDireccaoCursoOutrosElementos", "SubSonicProvider", VersaoWeb)

            ' CriaCampo takes the column name, then the table, then a raw SQL type text, then the
            ' provider name; it has no VersaoWeb argument. The type text carries its own
            ' nullability, so 'VARCHAR(50) NULL' yields a column that existing rows can leave
            ' empty. Like CriaTabela above, it runs on every call, so it has to tolerate the
            ' column already existing.
            Actualizacoes_Funcoes.CriaCampo("Telefone", "P_Professor", "VARCHAR(50) NULL", "SubSonicProvider")

            '---------------------------
            'Decreto-Lei 139/2012
            '---------------------------
            Actualizacoes_Funcoes.CriaCampo("NIF", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            ' This run of D_EncarregadoEducacao columns is all INT NULL, so each new FK_ column
            ' starts empty on existing rows rather than needing a value.
            Actualizacoes_Funcoes.CriaCampo("FK_Nacionalidade", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_Naturalidade", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_Distrito", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_Concelho", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_Freguesia", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_FormacaoProfissional", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_Profissao", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_SituacaoEmprego", "D_EncarregadoEducacao", "INT NULL", "SubSonicProvider")

            ' ProvaRecuperacao is a BIT NULL flag on M_LinhaMatriculaModulo. The later
            ' NotaPorEquivalencia, FK_SituacaoModulo and DataSituacaoModulo columns land on the
            ' same table.
            Actualizacoes_Funcoes.CriaCampo("ProvaRecuperacao", "M_LinhaMatriculaModulo", "BIT NULL", "SubSonicProvider")


            ' D_Configuracao switches are added as BIT NULL throughout the method, so on an
            ' existing row each new switch reads as NULL until something writes it. Nothing in
            ' this method writes them.
            Actualizacoes_Funcoes.CriaCampo("UsaProgramaWinga", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_DistribuicaoModulo", "P_ProfessorSumario", "INT NULL", "SubSonicProvider")

            ' Guarded creation: NumBI is added only while P_Professor has no NumeroIdentificacao
            ' column. On an older database the first run finds NumeroIdentificacao missing and
            ' adds NumBI. The 2011.012 block further down then adds NumeroIdentificacao, so on
            ' later runs this check is true and NumBI is left alone. A database that already has
            ' NumeroIdentificacao gets no NumBI from this line.
            If Actualizacoes_Funcoes.VerificaExisteCampoTabela("P_Professor", "NumeroIdentificacao", "SubSonicProvider") = False Then
                Actualizacoes_Funcoes.CriaCampo("NumBI", "P_Professor", "INT NULL", "SubSonicProvider")
            End If

            ' The UsaPrograma flags, like the other D_Configuracao switches, are plain nullable
            ' bits, and nothing here sets their values.
            Actualizacoes_Funcoes.CriaCampo("UsaProgramaGestRec", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("UsaProgramaGestRecP", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            ' Two INT NULL columns are added side by side on M_Turma, and nothing in this method
            ' fills them.
            Actualizacoes_Funcoes.CriaCampo("DTDiaSemanaAtende", "M_Turma", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_TempoLectivoDTTempoAtende", "M_Turma", "INT NULL", "SubSonicProvider")

            ' TipoSumario on M_SumarioOrientadorAluno is text here. The 2012.265 block adds a
            ' separate integer FK_TipoSumario to the same table. The 2012.169 block adds an INT
            ' TipoSumario on P_ProfessorSumario, which is a different table.
            Actualizacoes_Funcoes.CriaCampo("TipoSumario", "M_SumarioOrientadorAluno", "VARCHAR(50) NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("MarcacaoSumariosDiaria", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("SumariosObrigatoriosFaltas", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            ' M_MatriculaComportamentoAluno gains FK_Disciplina and FK_Turma here. Nothing in this
            ' method creates that table itself.
            Actualizacoes_Funcoes.CriaCampo("FK_Disciplina", "M_MatriculaComportamentoAluno", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FK_Turma", "M_MatriculaComportamentoAluno", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("NumMaxFaltInjustificadas", "M_OfertaCurricular", "INT NULL", "SubSonicProvider")

            ' AnoLectivoInicio and AnoLectivoFim go on C_CursoContratoFormacao, which the opening
            ' table list creates earlier in the same run.
            Actualizacoes_Funcoes.CriaCampo("AnoLectivoInicio", "C_CursoContratoFormacao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("AnoLectivoFim", "C_CursoContratoFormacao", "INT NULL", "SubSonicProvider")

            ' ActaBloqueada and Periodo target M_EquipaPedagogicaActas and
            ' M_EquipaPedagogicaSinteses, both created in the opening table list.
            Actualizacoes_Funcoes.CriaCampo("ActaBloqueada", "M_EquipaPedagogicaActas", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("Periodo", "M_EquipaPedagogicaSinteses", "INT NULL", "SubSonicProvider")

            ' AnoLectivoConclusao is declared VARCHAR(50), not a number, so the year it holds is
            ' stored as text.
            Actualizacoes_Funcoes.CriaCampo("AnoLectivoConclusao", "M_Habilitacao", "VARCHAR(50) NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("OrdemNaturalModulos", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            ' DataInicioContrato is the first of many nullable columns this method adds to
            ' M_Matricula. The method never writes values into those columns directly.
            Actualizacoes_Funcoes.CriaCampo("DataInicioContrato", "M_Matricula", "DATETIME NULL", "SubSonicProvider")

            ' Three columns go on D_Escola, which the opening list creates on this same run.
            ' EscolaPrivada is a bit, while NISS and NumCGA are kept as text.
            Actualizacoes_Funcoes.CriaCampo("EscolaPrivada", "D_Escola", "BIT NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("NISS", "D_Escola", "VARCHAR(50) NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("NumCGA", "D_Escola", "VARCHAR(50) NULL", "SubSonicProvider")

            '------------------------------------------------------------------------
            '	NOVOS CAMPOS PARA MATRICULAS ITINERANCIAS DO DESPACHO 7311/2014
            '------------------------------------------------------------------------
            Actualizacoes_Funcoes.CriaCampo("EscalaoEIniciativas", "M_Matricula", "VARCHAR(50) NULL", "SubSonicProvider")

            ' The three _Patrocinio columns and the four after them mix INT, VARCHAR, FLOAT and
            ' DATETIME types, each with NULL. Enrolments already stored stay valid without values.
            Actualizacoes_Funcoes.CriaCampo("IDRegime_Patrocinio", "M_Matricula", "INT NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("EscolaEnsinoRegular_Patrocinio", "M_Matricula", "VARCHAR(255) NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("Grau_Patrocinio", "M_Matricula", "VARCHAR(50) NULL", "SubSonicProvider")

            ' Capitacao_Desenvolvimento is FLOAT NULL, while the two date columns that follow are
            ' DATETIME NULL.
            Actualizacoes_Funcoes.CriaCampo("Capitacao_Desenvolvimento", "M_Matricula", "FLOAT NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("Encaminhamento_Cooperacao", "M_Matricula", "VARCHAR(50) NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("Inicio_Cooperacao", "M_Matricula", "DATETIME NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("Validade_Cooperacao", "M_Matricula", "DATETIME NULL", "SubSonicProvider")
            '------------------------------------------------------------------------
            Actualizacoes_Funcoes.CriaTabela("D_DisciplinasMISI", "SubSonicProvider", VersaoWeb)


            ' From here most calls change catalogue rows rather than schema. They pass literal ids
            ' and codes, and the method does no lookup of its own, so each call depends on the
            ' target database holding the rows those numbers point at. InsereSituacaoMatricula
            ' pairs a short code with its label, the same two-argument form used for 'F' in the
            ' 2012.270 block.
            Actualizacoes_Funcoes2.InsereSituacaoMatricula("NF", "Não Frequenta")

            ' The abbreviation text comes first and the numeric id second. That is the same order
            ' as CorrigeAbreviaturaDisciplina later, which also takes VersaoWeb.
            Actualizacoes_Funcoes2.InsereAbreviaturaDisciplina("A.S.C.", 45)

            ' InsereModulo takes a first number shared by all three calls, then an integer
            ' position, the same position as text, a name and two more numbers. The three calls
            ' differ only in the position 1, 2, 3 and the trailing digit of the name.
            Actualizacoes_Funcoes2.InsereModulo(323, 1, "1", "Formação em contexto de trabalho 1", 0, 1)
            Actualizacoes_Funcoes2.InsereModulo(323, 2, "2", "Formação em contexto de trabalho 2", 0, 1)
            Actualizacoes_Funcoes2.InsereModulo(323, 3, "3", "Formação em contexto de trabalho 3", 0, 1)

            ' InsereModuloComMatriz has seven arguments. In the calls in this method, a named
            ' module has 0 as the last argument. A call with an empty name passes a non-zero last
            ' number or a DaIDModuloPeloCodigoInterno result instead.
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1586, 17, "17", "Ferramenta de Autor III", 36, 1, 0)

            Actualizacoes_Funcoes2.InsereModuloComMatriz(1584, 7, "7", "Linguagem de Programação V", 39, 1, 0)

            ' The second argument keeps counting across the three lettered groups while the code
            ' text restarts. 16A to 21A take 16 to 21, 16B to 21B take 22 to 27, and 16C to 20C
            ' take 28 to 32. So '16B' sits at position 22, not 16.
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 16, "16A", "Introdução à Química dos Alimentos", 24, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 17, "17A", "Qualidade Alimentar", 21, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 18, "18A", "Transgenia, Biodiversidade e Biossegurança", 18, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 19, "19A", "Materiais Poliméricos", 21, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 20, "20A", "Controlo de Qualidade de Materiais Políméricos", 36, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 21, "21A", "Controlo de Qualidade da Embalagem", 30, 1, 0)

            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 22, "16B", "Introdução e Conceitos Fundamentais de Polímeros", 27, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 23, "17B", "Características Estruturais dos Polímeros", 24, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 24, "18B", "Polímeros Comuns e de Engenharia", 27, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 25, "19B", "Propriedades das Poliolefinas", 27, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 26, "20B", "Estabilização das Poliolefinas", 24, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 27, "21B", "Processos de Transformação de Polímeros", 21, 1, 0)

            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 28, "16C", "Parâmetros físicos in-situ e amostragem de águas", 24, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 29, "17C", "Parâmetros por volumetria de ácido-base e de precipitação", 24, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 30, "18C", "Parâmetros por volumetrias de complexação e de oxidação-redução", 36, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 31, "19C", "Parâmetros por métodos ópticos", 36, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2209, 32, "20C", "Parâmetros relativos a nutrientes", 30, 1, 0)


            ' 'OP9' is a code text that is not a number, while its position argument is 18; the
            ' two are independent values.
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1076, 18, "OP9", "Animação de Bibliotecas", 21, 1, 0)

            ' CorrigeTextoModulo takes the new text, a number in the second slot, VersaoWeb, and a
            ' number in the fourth slot. Three shapes appear in this method: an id second with 0
            ' fourth, as here; 0 second with the id fourth; and the same id in both slots. Which
            ' slot matters is decided inside the helper, so a new call is best modelled on an
            ' existing call for a similar case.
            Actualizacoes_Funcoes2.CorrigeTextoModulo("O Mundo do Trabalho", 96, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Organização Laboral", 1148, VersaoWeb, 0)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Ferramenta de Autor I", 2716, VersaoWeb, 0)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Laboratório de Audiovisuais", 2703, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Produção e Realização audiovisual", 2704, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Expressão vocal e instrumental", 4102, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("O trabalho como factor de desenvolvimento e integração social", 4122, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Descobrindo a Sociologia", 3938, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Communication et globalisation", 102, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("O Mundo no Trabalho", 96, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Organizações de apoio à comunidade", 4118, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("A escola no desenvolvimento pessoal e social", 4120, VersaoWeb, 0)


            Actualizacoes_Funcoes2.CorrigeTextoModulo("Higiene e Segurança", 172, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Estaleiros de Construção Civil", 732, VersaoWeb, 0)

            ' The same text goes to four different ids, one call each. There is no batch form, so
            ' every id needs its own line.
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Geometria Descritiva 2: do Plano ao Sólido", 804, VersaoWeb, 0)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Geometria Descritiva 2: do Plano ao Sólido", 750, VersaoWeb, 0)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Geometria Descritiva 2: do Plano ao Sólido", 2033, VersaoWeb, 0)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Geometria Descritiva 2: do Plano ao Sólido", 2042, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Reorçamento em Obra", 841, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Ambientes Virtuais", 4174, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("O Mundo Profissional", 620, VersaoWeb, 0)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("O Mundo Profissional", 617, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Projecto-Base", 3907, VersaoWeb, 0)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Projectos especiais", 3913, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Transformadores", 862, VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Sistemas Solares III", 4273, VersaoWeb, 0)

            ' CriaPerfil pairs a numeric key with a profile name. The keys used in this method are
            ' 5 here and 6 further down.
            Actualizacoes_Funcoes2.CriaPerfil(5, "Contabilidade")

            ' VerificaSituacaoSinteses and VerificaCursoSemEstrutura have no version guard, so
            ' like the rest of this section they run again on every call.
            Actualizacoes_Funcoes2.VerificaSituacaoSinteses()

            Actualizacoes_Funcoes2.VerificaCursoSemEstrutura(5211, 5160)

            ' Fourteen modules for 2207 are inserted with empty names and a last argument that
            ' rises with the position. Position 9 pairs with 4081, 10 with 4082, and so on up to
            ' 22 with 4094, a fixed offset of 4072. Reordering or skipping a line here would break
            ' that correspondence.
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 9, "9", "", 30, 1, 4081)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 10, "10", "", 25, 1, 4082)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 11, "11", "", 30, 1, 4083)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 12, "12", "", 35, 1, 4084)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 13, "13", "", 30, 1, 4085)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 14, "14", "", 24, 1, 4086)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 15, "15", "", 30, 1, 4087)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 16, "16", "", 22, 1, 4088)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 17, "17", "", 22, 1, 4089)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 18, "18", "", 35, 1, 4090)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 19, "19", "", 30, 1, 4091)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 20, "20", "", 35, 1, 4092)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 21, "21", "", 25, 1, 4093)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(2207, 22, "22", "", 25, 1, 4094)

            ' para o Curso 170 - Técnico Auxiliar de Saúde
            ' Modulo 16 - carga horária passa a 100 horas
            ' Modulo 17 - carga horária passa a 100 horas
            Actualizacoes_Funcoes2.VerificaMudaCargaHorariaAreaExpressoes()

            ' Of the VerificaMudaCargaHoraria calls, only this one is given VersaoWeb; the others
            ' take no arguments.
            Actualizacoes_Funcoes2.VerificaMudaCargaHorariaTecnicasMultimedia(VersaoWeb)


            Actualizacoes_Funcoes2.VerificaMudaCargaHorariaDesignComunicacaoAudioVisuais()

            Actualizacoes_Funcoes2.VerificaMudaCargaHorariaSistemadeInformacao()

            Actualizacoes_Funcoes2.VerificaMudaCargaHorariaAnimadorSocioCultural()

            ' Passar a disciplina "Laboratórios Teatrais" do Curso Técnico de Interpretação Representação de Artes de Espectáculo para "Sistemas Teatrais" no Curso Técnico de Interpretação e Animação Recorrendo a Expressão Dramática
            Actualizacoes_Funcoes2.MudaDisciplinaDeCurso(5245, 183, 209, False)

            ' These Verifica calls take no arguments, so every course, discipline and module they
            ' touch is fixed inside the helpers.
            Actualizacoes_Funcoes2.VerificaModulosTecnicoSegurancaSalvamento()

            Actualizacoes_Funcoes2.VerificaModulosTecnicoArtesEspectaculoInterpretacao()

            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCCMedicoes()

            ' VerificaModulosFQCursoTCC takes one id and a flag. The calls in this stretch pass
            ' False, while the long list further down and the versioned blocks pass True. The
            ' trailing comments hold extra numbers that the call does not receive.
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(948, False) '2352 --> 948


            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1005, False) ' 2396 --> 1005

            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1024, False) ' 2391 --> 1024


            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(967, False) ' 2392 --> 967


            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(986, False) ' 2397 --> 986

            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(108, False) '3186 --> 108


            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(594, False) '3188 --> 594

            Actualizacoes_Funcoes2.VerificaModulosFrancesIniciacao()

            '41 - Técnico de Construção Civil
            'não existem disciplinas: Expressão Expressiva, Expressões Gráficas, Tecnologias da Construção, Equipamentos de Construção e Instalações Provisórias, Organização e Planeamento
            '42 - Tecnico de Construção Civil - Preparação de Obras 1 2 3 
            'não existem disciplinas:  Actividades Laboraturais e Traçado de Modelos, Concepção Assistida por computador, Planeamento, Organização e Gestão de Obras
            Actualizacoes_Funcoes2.VerificaModulosNaoExistemDisciplinas(41)
            Actualizacoes_Funcoes2.VerificaModulosNaoExistemDisciplinas(42)

            ' Técnico de Balanceamento e Afinação e Manutenção preventiva, o total de horas da disciplina de Organização passa a 100 e não a 140.
            Actualizacoes_Funcoes2.MudaTotalHorasDisciplinaDaMatriz(810, 140, 100)

            'Gestão e Programação de Sistemas Informáticos ; Informática de Gestão; Vendas; Comércio (a partir de 95/96); Técnico de Relojoaria; Automação, Robótica e Controlo Industrial; Design de Calçado; Design Têxtil para Estamparia; Design Têxtil para Malhas; Design Têxtil para Tecelagem; Planeamento e Coordenação de Obra e Animação em Turismo de Saúde e Bem-Estar ; Técnico Auxiliar de Saúde -> o total de horas da disciplina de Gestão de Recursos Humanos passa a 140 e não a 100 horas.
            Actualizacoes_Funcoes2.MudaTotalHorasDisciplinaDaMatriz(241, 100, 140)

            'Falta adicionar o Curso - Técnico de Processamento e Controlo de Qualidade Alimentar com a Duração de 2700 horas
            'Adicionar a esta Escola e este Curso o Modulo de Formação em Contexto de Trabalho
            Actualizacoes_Funcoes2.VerificaCursoSemMatrizCurricular(5217, 1)

            'Técnico de Processamento e Controlo de Qualidade Alimentar (A Partir De 2005/2006)  -> 4º: LabTrab e Transf dos Produtos. Mod  35-> está com t. operacionais, deve ser Laboratório e Transf. de Produtos.	O Mundo do Trabalho e Sociologia com 33 horas não existe esse total (em nenhum curso) passa a ser 21.	Gestão de Higiene e Qualidade -> 21
            ' 5 º período: Bioquímica -> 21 horas e Intervenção no meio ambiente -> 33h
            ' 7 ºperíodo -> Intervenção Ambiental -> 33 horas
            ' 9 ª o Meio Ambiente - Princípios de Ecologia e de Ecossitemologia -> 33 horas
            ' Biodiversidade, recursos naturais e utilização sustentada -> 33 h

            Actualizacoes_Funcoes2.VerificaCursoSemMatrizCurricular(Actualizacoes_Funcoes.CriaNovoCurso("Técnico de Processamento e Controlo de Qualidade Alimentar (A Partir De 2005/2006)"), 1)

            'Técnico de Turismo (cursos já extinto) "Disciplinas de Línguas: 1ª Língua - Inglês 12º ano; 2ª Língua - Francês (de 6º a 9ª ano e 12º ano). Disciplinas que tenham Língua Estrangeira e que no sistema não tenha Módulos, para todos os níveis (7º,8º,9),10º,11,12)

            ' Falta acertar os módulos das línguas estrangerias apra o  Curso Técnico de Secretariado a partir de 2001/2002
            Actualizacoes_Funcoes2.VerificaModulosFaltamLinguasCursoSecretariado()

            '2448 - Técnico de Turismo (A Partir De 2004/2005)

            'Disciplinas de Línguas: 1ª Língua - Inglês (de 7º a 9º ano) 
            'Inglês com comunicação em língua inglesa - 10º ano | Disciplina com módulos: 1º - Nós e o Mundo à Nossa Volta (21 horas); 2º - As Profissões do Turismo (21 horas); 3º - ICTA/CTA Gastronomia e Restauração (21 horas) | 4º - Gastronomia e restauração (21 horas); 5º - ICTA/CTA Viagens / Agência de Viagens e Promoção Turísticas (21 horas) CTA 6º - Viagens / Agência de Viagens (21 horas) CTA 7º - ICTA / CTA Comunicação em Turismo e Promoção Turística (18 horas) + 8º - Comunicação em Turismo (18 horas) + 9º - Promoção Turística (18 horas)
            'nota: A informação desta disciplina foi dada a partir do Despacho E-10/ME/2004.(comunicar em inglês 10º ano) 528/ME/2006 (Inglês 12º ano) - Sendo que para o 12º ano já é considerado Nível de Continuação pela primeira vez


            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 1, "1", "Nós e o Mundo à Nossa Volta ", 21, 1, 0)
            ' The nine 1765 modules are inserted in position order 1 to 9. Positions 3, 5 and 7
            ' have empty names and the non-zero last arguments 2779, 2781 and 2783, while the rest
            ' are named and take 0. Some names end in a space, and the strings are passed with
            ' that space.
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 2, "2", "As Profissões do Turismo ", 21, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 3, "3", "", 21, 1, 2779)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 4, "4", "Gastronomia e Restauração", 21, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 5, "5", "", 21, 1, 2781)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 6, "6", "Viagens / Agência de Viagens", 21, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 7, "7", "", 18, 1, 2783)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 8, "8", "Comunicação em Turismo ", 18, 1, 0)
            Actualizacoes_Funcoes2.InsereModuloComMatriz(1765, 9, "9", "Promoção Turística ", 18, 1, 0)

            'Use derradeira tentativa este script só para confirmar que já não existem módulos por inserir nestes cursos
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoVendas()

            ' The VerificaModulosFaltamCurso helpers on Actualizacoes_Funcoes take no arguments in
            ' this part. From the 2012.109 block on, they take the provider name.
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoAnimadorSocioCultural()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoTurismo()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoMultimedia()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoContabilidade()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoComercio()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoHigieneSegurancaTrabalho()

            ' COJO -> Curso Técnico de Construção Civil e Obras Públicas / Curso Técnico de Obra - Edifícios 
            ' A disciplina Matemática faz parte da preparação com 120 horas e não na formação como esta no sistema com 180 horas
            Actualizacoes_Funcoes2.MudaDisciplinaDeCurso(5269, 119, 120, False)


            'Construção Civil / Obras - Edifícios : A disciplina Matemática faz parte da preparação com 120 horas e não na formação como esta no sistema com 180 horas
            Actualizacoes_Funcoes2.MudaDisciplinaDeCurso(5173, 119, 120, True)
            ' The same discipline and hours move here with True as the final flag, while the
            ' course 5269 call above used False.
            Actualizacoes_Funcoes2.MudaDisciplinaDeCurso(5171, 119, 120, True)


            'A carga horária do modulo 3897 é de 30 horas;
            'A carga horária do modulo 3899 é de 24 horas;
            'A carga horária do modulo 3903 é de 24 horas;
            'A carga horária do modulo 3909 é de 30 horas;
            'A carga horária do modulo 3913 é de 36 horas
            'Actualizar a carga horaria de alguns modulos apresentados da seguinte forma:
            'o	A carga horária do modulo 2212.. é de 20 horas
            'o	A carga horária do modulo 2213.. é de 20 horas
            'o	A carga horária do modulo 2214.. é de 20 horas
            'o	A carga horária do modulo 2215.. é de 28 horas
            'Actualizar a carga horaria de alguns modulos apresentados da seguinte forma:
            'o	A carga horária do modulo 2177 é de 27 horas
            'o	A carga horária do modulo 2182 é de 30 horas

            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(3897, 30)
            ' AlteraCargaHorariaModulos takes the module id first and the hours second.
            ' CorrigeCargaHorariaModulo in the 2011.017 block takes the hours first, so the two
            ' must not be swapped when copying calls between them.
            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(3899, 24)
            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(3903, 24)
            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(3909, 30)
            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(3913, 36)

            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(2212, 20)
            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(2213, 20)
            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(2214, 20)
            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(2215, 28)

            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(2177, 27)
            Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(2182, 30)

            'Mudar as seguintes designações ordens 1
            'O Mundo do Trabalho e Sociologia - o código ordem passa de 1 para 6
            'Português -> código ordem passa de 1 para 4
            '3345 - O Mundo do Trabalho e Sociologia
            '3343 - Português
            Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(3917, "6", 6)
            ' AlteraCodigoOrdemModulos takes an id, a code text and an order number. Here the text
            ' and the number agree, as in '4' with 4. In the 2011.017 block they differ, as in
            ' 'B1' with order 2.
            Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(3918, "4", 4)

            'Curso Técnico de Organização de Empresas no modulo 3344 - Gestão e Higiene de Qualidade 3º periodo - passa a ser a ordem 5	

            Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(3919, "5", 5)


            Actualizacoes_Funcoes2.RectificaSituacaoLinhaMatriculaModulosRepetidos()

            ' AlteraEstruturaCampo uses the same argument order as CriaCampo: column, table, new
            ' SQL type, provider. These three set NOME, PAI and MAE on I_IdentAluno to
            ' VARCHAR(255) NULL in the identification store, and they run on every call.
            Actualizacoes_Funcoes.AlteraEstruturaCampo("NOME", "I_IdentAluno", "VARCHAR(255) NULL", "SubSonicProviderIdentificacao")

            Actualizacoes_Funcoes.AlteraEstruturaCampo("PAI", "I_IdentAluno", "VARCHAR(255) NULL", "SubSonicProviderIdentificacao")

            Actualizacoes_Funcoes.AlteraEstruturaCampo("MAE", "I_IdentAluno", "VARCHAR(255) NULL", "SubSonicProviderIdentificacao")

            Actualizacoes_Funcoes.CriaTabela("D_TipoContratoMEMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_Funcoes.CriaTabela("D_CursosCEF_EFA_Prof_MEMISI", "SubSonicProvider", VersaoWeb)

            Actualizacoes_MISI.VerificaTabelaEscolasPrivadasMISI("SubSonicProvider", VersaoWeb)

            ' VerificaMudarModulosFisica is called with 1583 here and with 2050 further down.
            Actualizacoes_Funcoes2.VerificaMudarModulosFisica(1583)

            ' This CorrigeNomeCurso form takes a numeric course id. The 2012.134 block uses
            ' another form that matches the course by its old name text.
            Actualizacoes_Funcoes.CorrigeNomeCurso("SubSonicProvider", 5190, "Técnico de Informática de Gestão (A Partir De 2005/2006)")

            ' CodigoInterno is added to C_ModuloCurricular a few steps before the first
            ' DaIDModuloPeloCodigoInterno call in the method.
            Actualizacoes_Funcoes.CriaCampo("CodigoInterno", "C_ModuloCurricular", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("OrdemTurmaPeloNumeroMatricula", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("ProfessorPodeApagarSumario", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("OrdemPautasAlfabetica", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            ' From here several CriaTabela calls pass a literal False instead of VersaoWeb. These
            ' tables are therefore requested the same way whatever flag the caller gave.
            Actualizacoes_Funcoes.CriaTabela("D_Protocolos", "SubSonicProvider", False)

            Actualizacoes_Funcoes.CriaTabela("M_MatriculaAlunoAssiduidadeFCT", "SubSonicProvider", False)

            Actualizacoes_Funcoes.CriaTabela("H_Sala", "SubSonicProvider", False)

            Actualizacoes_Funcoes.CriaTabela("P_ProfessorCargaHoraria", "SubSonicProvider", False)

            Actualizacoes_Funcoes.CriaTabela("D_ApagouFaltaAluno", "SubSonicProvider", False)

            ' DaIDModuloPeloCodigoInterno runs first, as an argument, and its result becomes the
            ' number in the second slot. The lookup is repeated on every call of the method.
            Actualizacoes_Funcoes2.CorrigeTextoModulo("A identidade cooperativa", Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4396), VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Circuitos de Iluminação e de Sinalização", Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1513), VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Práticas de AVAC (Aquecimento, Ventilação e Ar Condicionado)", Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1518), VersaoWeb, 0)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Máquinas Térmicas (Máquinas de Combustão)", Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1493), VersaoWeb, 0)

            ' CorrigeAbreviaturaDisciplina takes the new abbreviation, the discipline id and
            ' VersaoWeb. The later 'P. S.' call shows the text is passed with its spaces and dots.
            Actualizacoes_Funcoes2.CorrigeAbreviaturaDisciplina("PG", 635, VersaoWeb)

            ' Despacho50_2005 and the other M_Matricula columns in this stretch are INT NULL or
            ' BIT NULL. They sit in the unconditional section, so they are requested on the first
            ' run that reaches them.
            Actualizacoes_Funcoes.CriaCampo("Despacho50_2005", "M_Matricula", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("EnderecoHTTP", "D_Configuracao", "VARCHAR(255) NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("MostraEnderecoHTTP", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("EscalaoAbonoFamilia", "M_Matricula", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("MatriculaActiva", "M_Matricula", "BIT NULL", "SubSonicProvider")

            ' These three columns target D_MapaApuramentoMISI, which the opening table list
            ' creates, so the table step comes before them within the same run.
            Actualizacoes_Funcoes.CriaCampo("NaoTemCantina", "D_MapaApuramentoMISI", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("TotalRefeicoesEscalaoA", "D_MapaApuramentoMISI", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("TotalRefeicoesEscalaoB", "D_MapaApuramentoMISI", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("MostraLicencaNosRelatorios", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("CodigoEscola", "D_Escola", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("AccaoRealizada", "D_AccoesFormacaoMISI", "BIT NULL", "SubSonicProvider")

            ' NumMinutosUmTempo and SumariosPorHoraInicioFim go on D_Configuracao. The HoraInicio
            ' and HoraFim columns just after them go on P_ProfessorSumario.
            Actualizacoes_Funcoes.CriaCampo("NumMinutosUmTempo", "D_Configuracao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("SumariosPorHoraInicioFim", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            ' HoraInicio and HoraFim are VARCHAR(50), so times are kept as text rather than as a
            ' time type.
            Actualizacoes_Funcoes.CriaCampo("HoraInicio", "P_ProfessorSumario", "VARCHAR(50) NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("HoraFim", "P_ProfessorSumario", "VARCHAR(50) NULL", "SubSonicProvider")

            ' These two columns go to I_IdentAluno in the store named by
            ' SubSonicProviderIdentificacao, not the main store.
            Actualizacoes_Funcoes.CriaCampo("BoletimVacinasActualizado", "I_IdentAluno", "BIT NULL", "SubSonicProviderIdentificacao")

            Actualizacoes_Funcoes.CriaCampo("DataProximaVacina", "I_IdentAluno", "DATETIME NULL", "SubSonicProviderIdentificacao")

            Actualizacoes_Funcoes.CriaCampo("NotaPorEquivalencia", "M_LinhaMatriculaModulo", "BIT NULL", "SubSonicProvider")

            ' FK_Turma is added to P_SumarioDTurmaDCurso, which the opening list creates earlier
            ' in this same call.
            Actualizacoes_Funcoes.CriaCampo("FK_Turma", "P_SumarioDTurmaDCurso", "INT NULL", "SubSonicProvider")

            ' Both counters are INT NULL on M_EstatutoAlunoMedidasCorrectivas. The 2012.179 block
            ' later sets the Modalidade and Avaliacao columns on this table to VARCHAR(600) NULL.
            Actualizacoes_Funcoes.CriaCampo("FaltasJustificadasRecupera", "M_EstatutoAlunoMedidasCorrectivas", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FaltasInJustificadasRecupera", "M_EstatutoAlunoMedidasCorrectivas", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("ImprimeFreguesiaNosMapas", "D_Escola", "BIT NULL", "SubSonicProvider")

            ' Script para criar a Tabela a partir da tabela C_ModuloCurricular
            Actualizacoes_Scripts_Modulos.VerificaScriptCriarTabelaTMP_ModuloCurricularCorreuBem("SubSonicProvider")

            ' From this point the VerificaModulosFQCursoTCC calls pass True. The trailing comments
            ' carry extra numbers that the calls do not receive.
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(394, True) '395 - TCP - Linguagens e Estruturas Matemáticas
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(575, True) '579 - TCP - Física
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1444, True) '560 - TCP - Instrumentação Química
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1482, True) '1487 - TCP - Instrumentação Química
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(727, True) '564 - TCP - Desenho e Geometria
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(413, True) '581 - Introdução à Química

            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(9, True) '2361 --> 9
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(47, True) '2333 --> 47
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(516, True) '2379 --> 516
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(929, True) '2384 --> 929
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(891, True) '2382 --> 891
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(910, True) '2383 --> 910
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1622, True) '3187 --> 1622
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1721, True) '34 --> 1721
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(478, True) '2036 --> 478
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(375, True) '565 --> 375
            ' These five calls carry no trailing comment and take the same two arguments as the
            ' ones above.
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(747, True)
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1463, True)
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(535, True)
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(554, True)
            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(651, True)
            'Indicar que modulos é que foram indevidamente inseridos na criação destes cursos: 2 - Inglês Iniciação
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5169, 279, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Gestão", "Inglês (Iniciação)", VersaoWeb, False)
            ' EliminaModulosErradosDisciplina_InsereCorrectos takes the provider, a course id, a
            ' second id and a module id. It then takes a course name text, a discipline name text,
            ' VersaoWeb and a final flag. The module id comes from
            ' DaIDModuloPeloCodigoInterno(4325), which is evaluated again in each call of this
            ' group rather than once for the group.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5171, 298, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Comércio", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5211, 2197, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Análise Laboratorial", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5175, 940, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Construção Civil / Técnico de Obra - Edificios", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5192, 586, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Gestão e Programação de Sistemas Informáticos", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5190, 424, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Informática de Gestão", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5173, 337, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Vendas", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5168, 260, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Contabilidade", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5205, 739, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Higiene e Segurança do Trabalho", "Inglês (Iniciação)", VersaoWeb, False)

            ' The numbers after the call are only a comment; the call itself receives 443 as its
            ' second id.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5191, 443, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Gestão de Equipamentos Informáticos", "Inglês (Iniciação)", VersaoWeb, False)  ' 400; 445; 447; 443 

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5202, 681, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Manutenção Industrial / Electromecânica", "Inglês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5204, 719, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Gestão do Ambiente", "Inglês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5180, 1035, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Construção Civil / Organização e Preparação de Obra - Medições e Orçamentos", "Inglês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5154, 100, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Quimica Industrial", "Inglês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5189, 405, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Mecatrónica", "Inglês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5160, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Análise Laboratorial (2004/2005)", "Inglês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5200, 643, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Frio e Climatização", "Inglês (Iniciação)", VersaoWeb, False)


            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5158, 39, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Mecânica / Manutenção Industrial", "Inglês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5183, 508, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Electrónica, Automação e Comando", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5199, 921, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Energias Renováveis - Sistemas de Bioenergia", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5198, 902, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Energias Renováveis - Sistemas Eólicos", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5197, 883, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Energias Renováveis - Sistemas Solares", "Inglês (Iniciação)", VersaoWeb, False)


            'Rever o Técnico de Processamento e Controlo de Qualidade Alimentar
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5325, 2240, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Processamento e Controlo de Qualidade Alimentar", "Inglês (Iniciação)", VersaoWeb, False)

            ' The Francês (Iniciação) group repeats the pattern with the lookup for 4331 instead
            ' of 4325. For every course listed here, the second id is one higher than that
            ' course's Inglês entry: 5190 uses 424 for Inglês and 425 here.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5190, 425, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Informática de Gestão", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5169, 280, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Gestão", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5211, 2198, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Análise Laboratorial", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5175, 941, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Construção Civil / Técnico de Obra - Edificios", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5173, 338, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Vendas", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5205, 740, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Higiene e Segurança do Trabalho", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5202, 682, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Manutenção Industrial / Electromecânica", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5204, 720, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Gestão do Ambiente", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5180, 1036, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Construção Civil / Organização e Preparação de Obra - Medições e Orçamentos", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5154, 101, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Quimica Industrial", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5200, 644, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Frio e Climatização", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5160, 2, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Análise Laboratorial (2004/2005)", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5199, 922, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Energias Renováveis - Sistemas de Bioenergia", "Francês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5198, 903, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Energias Renováveis - Sistemas Eólicos", "Francês (Iniciação)", VersaoWeb, False)

            ' espanhol continuação
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5190, 423, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010), "Técnico de Informática de Gestão", "Espanhol (Continuação)", VersaoWeb, False)
            ' The Espanhol (Continuação) group uses the lookup for 5010. For courses that also
            ' appear above, its second id is one lower than the Inglês entry. Course 5190, for
            ' example, goes 423, 424, 425 across the three language groups.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5205, 738, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010), "Técnico de Higiene e Segurança do Trabalho", "Espanhol (Continuação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5191, 442, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010), "Técnico de Gestão de Equipamentos Informáticos", "Espanhol (Continuação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5200, 642, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010), "Técnico de Frio e Climatização", "Espanhol (Continuação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5197, 882, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010), "Técnico de Energias Renováveis - Sistemas Solares", "Espanhol (Continuação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5325, 2239, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010), "Técnico Processamento e Controlo de Qualidade Alimentar", "Espanhol (Continuação)", VersaoWeb, False)


            '------------------------
            '	Gerais
            '------------------------
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoAnaliseLaboratorial()
            ' This long run of VerificaModulosFaltam calls has no version guard. Each check is
            ' executed on every call of the method, in the order listed.
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoConstrucaoCivilObrasEdificios()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoManutencaoIndustrialElectromecanica()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoGestaoDoAmbiente()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoConstrucaoCivilPreparacaoObrasMedicoesOrcamentos()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDesenho3D()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDesignDesignEquipamento()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDeGestao()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoGestaoProgramacaoSistemasInformaticos()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDeRecepcao()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDesignGrafico()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoServicosJuridicos()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoInstalacoesElectricas()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoApoioInfancia()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoRestauracaoRestauranteBar()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoRestauracaoCozinhaPastelaria()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoTurismoAmbientalRural()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoManutencaoIndustrialMecatronicaAutomovel()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoAuxiliarProtesicoProteseDentaria()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoApoioPsicossocial()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoSegurancaSalvamentoMeioAquatico()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoInformaticaGestao()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoGestaoEquipamentoInformatico()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoQuimicaIndustrial()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoAnalisesLaboratorial20042005()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoMecatronica()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoManutencaoIndustrialEletromecanica20062007()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoMecanicaManutencaoIndustrial()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoFrioClimatizacao()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoElectronicaAutomacaoComando()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoEnergiasRenovaveisSistemaBioenergia()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoEnergiasRenovaveisSistemaEolico()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoEnergiasRenovaveisSistemaSolares()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoProducaoMetalomecanicaProjeccaoMaquinaria()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoProcesControloQualidadeAlimentar()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoElectronicaAutomacaoComputadores()
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoElectronicaAutomacaoInstrumentacao()

            ' AlteraNomeOrgaoGestao sets the text for a numeric key. The same helper later sets
            ' keys 4, 5 and 10, and key 1 in the 2011.006 block. CriaNovoOrgaoGestao adds keys 12,
            ' 13 and 14, passed as strings.
            Actualizacoes_Funcoes.AlteraNomeOrgaoGestao("SubSonicProvider", 2, "Diretor(a)")

            ' Two courses are created here, before
            ' VerificaDistribuicaoCurricularCursoTecnicoOrgEventos and the module checks that
            ' follow in the same call.
            Actualizacoes_Funcoes.CriaNovoCursoTecnicoOrganizacaoEventos("SubSonicProvider")

            Actualizacoes_Funcoes.CriaNovoCursoTecnicoQuimicaIndustrial("SubSonicProvider")

            'Criar a DC aos Cursos Criados
            Actualizacoes_Funcoes.VerificaDistribuicaoCurricularCursoTecnicoOrgEventos("SubSonicProvider")

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoJardinagemEspacosVerdes()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoOrganizacaoEventos()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoCeramicaArtistica()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoElectricistaNaval()

            ' These two calls use the same course and second id but different lookups, for 5124
            ' and 2339, so both module ids pass through the helper for that discipline.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5251, 1483, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5124), "Técnico de Manutenção Industrial - Mecatrónica Automóvel", "Tecnologia e Processos", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5251, 1483, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2339), "Técnico de Manutenção Industrial - Mecatrónica Automóvel", "Tecnologia e Processos", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5250, 1464, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5125), "Técnico de Manutenção Industrial - Mecatrónica", "Tecnologia e Processos", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5198, 911, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5127), "Técnico de Energias Renováveis - Sistemas Eólicos", "Tecnologia e Processos", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5199, 930, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5127), "Técnico de Energias Renováveis - Sistemas de Bioenergia", "Tecnologia e Processos", VersaoWeb, False)


            ' Here the module argument is the raw number 4331 or 4325 rather than a
            ' DaIDModuloPeloCodigoInterno result as in the groups above, and the helper receives
            ' the number exactly as written.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5206, 816, 4331, "Técnico de Cerâmica Artística", "Francês (iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5206, 815, 4325, "Técnico de Cerâmica Artística", "Inglês (iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5181, 471, 4331, "Técnico de Electricidade Naval", "Francês (iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5181, 470, 4325, "Técnico de Electricidade Naval", "Inglês (iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5184, 528, 4331, "Técnico de Electrónica, Automação e Computadores", "Francês (iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5184, 527, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Electrónica, Automação e Computadores", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5185, 546, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Electrónica, Automação e Instrumentação", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5185, 547, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Electrónica, Automação e Instrumentação", "Francês (Iniciação)", VersaoWeb, False)


            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5204, 732, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5149), "Técnico de Gestão do Ambiente", "Projectos em Ambiente", VersaoWeb, False)

            'Técnico de Electrónica, Automação e Computadores a Partir de 2002/2003 e 2003/2004 falta actualizar o terceiro período para trocar 2572 (Biologia e Gealogia) por 2598 (Biologia e Geologia da Terra

            'Curso Técnico de Construção Civil / Obras / Edifícios 1997/1998 em que o segundo período aparece disciplina Física 
            '<AD> Técnico de Electrónica, Automação e Instrumentação a Partir de 2002/2003 - no segundo periodo em vez de aparecer a disciplina <TIE> Técnicas Informáticas <AD> está com <LEN> Linguagens Não Estruturadas Tipo Fortran

            '-----------------------------------------------------------
            '	Criar os 2 cursos Instrumentistas
            '-----------------------------------------------------------
            Actualizacoes_Funcoes.CriaNovoCursoInstrumentistaSoproPercursao("SubSonicProvider")
            ' The two instrumentist courses are created before the two
            ' VerificaModulosFaltamCursoInstrumentista checks that come right after them.
            Actualizacoes_Funcoes.CriaNovoCursoInstrumentistaCordasTecla("SubSonicProvider")

            'Instrumentista de Sopro e Percursão - Fagote
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoInstrumentistaSoproPercursao()


            'Instrumentista de Cordas e Teclas - Violoncelo (Modulo 16 - Taticas & Percursão)
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoInstrumentistaCordasTeclas()


            'Modulso 1ª 8 4ª e 5ª
            '03/0051	8 horas	
            ' Sistemas Eólicos e Instalações complementares 
            'Devera passar para								
            '03/0051	8 horas Com 12 Campos	In-Exp. - FLM

            '04/0051	8 horas	
            'Sistemas Eólicos e Instalações Complementares - Português	
            'Deverá passar a								
            '04/0051	30 horas Com 12 Campos	LP - FLM

            '04/0051	12 horas Com 1 Campo	
            'Comunicação de Trabalho - Fr
            'Deverá passar a								
            '04/0051	12 horas Com 1 Campo	CT - FrLD
            '-----------------------------------------------------------

            'Com 12 Campos	Prod. Oficinal / Venda

            'Sistema de Bioenergias - Com 12 Campos	Abertura	
            '03/0051	8 horas			
            '03/0051	8 horas		TOA - FLM	
            '03/0051	8 horas		Com 12 Campos	In-Exp. - FLM

            Actualizacoes_Funcoes.CorrigeModulosTecnicoEnergiasRenovaveis_SistemasEolicos_PraticasOficinais("SubSonicProvider")

            ' The two CorrigeModulosTecnicoEnergiasRenovaveis helpers take only the provider name.
            ' The course and module changes described in the comment above are fixed inside them.
            Actualizacoes_Funcoes.CorrigeModulosTecnicoEnergiasRenovaveis_SistemasBioenergias_PraticasOficinais("SubSonicProvider")

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5200, 652, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5198), "Técnico de Frio e Climatização", "Tecnologia e Processos", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5200, 654, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5202), "Técnico de Frio e Climatização", "Desenho Técnico", VersaoWeb, False)


            ' VerificaTipoDocIdentAlunos runs against the identification store, the one that holds
            ' I_IdentAluno.
            Actualizacoes_MISI.VerificaTipoDocIdentAlunos("SubSonicProviderIdentificacao")

            Actualizacoes_Scripts_VerificaNovosCursosCEFEFAPROF.VerificaExistemNovosCursosCEF_EFA_PROF("SubSonicProvider")

            ' InsereNovoTipoContratoME gets the numeric key 7 and a label. D_TipoContratoMEMISI
            ' was requested earlier in this call.
            Actualizacoes_MISI.InsereNovoTipoContratoME("SubSonicProvider", 7, "Programa (DRELVT)")

            ' These two CriaTabela calls come before the columns that depend on them:
            ' FK_EpocaRecuperacao on M_ProvaRecuperacao here, and SalaProva on
            ' D_CalendarioEpocaRecuperacao a little later.
            Actualizacoes_Funcoes.CriaTabela("D_EpocasRecuperacao", "SubSonicProvider", False)
            Actualizacoes_Funcoes.CriaTabela("D_CalendarioEpocaRecuperacao", "SubSonicProvider", False)
            Actualizacoes_Funcoes.CriaCampo("FK_EpocaRecuperacao", "M_ProvaRecuperacao", "INT NULL", "SubSonicProvider")
            Actualizacoes_Funcoes.CriaCampo("FaltouProva", "M_ProvaRecuperacao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5252, 1564, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5206), "Técnico de Manutenção Industrial - Aeronaves", "Tecnologia e Processos", VersaoWeb, False)

            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1563, True)

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoManutencaoIndustrialAeronaves()

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Seguros no transporte", Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2892), VersaoWeb, 0)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5272, 1528, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5209), "Técnico de Transportes", "Tecnologia e Gestão de Transportes", VersaoWeb, False)

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoTransportes()

            ' CriaNovaDescricaoSAE pairs key 4 with a label in the main store.
            Actualizacoes_Funcoes2.CriaNovaDescricaoSAE("SubSonicProvider", 4, "Coordenador(a) Técnico(a)")

            ' Criar Tabela para Correr MISI com Códigos ENES
            Actualizacoes_Funcoes.CriaTabela("D_CursosENES", "SubSonicProvider", False)

            ' SalaProva is added to D_CalendarioEpocaRecuperacao, which the calls above create, so
            ' the table step is already behind it in this run.
            Actualizacoes_Funcoes.CriaCampo("SalaProva", "D_CalendarioEpocaRecuperacao", "VARCHAR(255) NULL", "SubSonicProvider")

            ' ParametroDisciplinaMISI is declared VARCHAR(255) NULL on C_Disciplina.
            Actualizacoes_Funcoes.CriaCampo("ParametroDisciplinaMISI", "C_Disciplina", "VARCHAR(255) NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.AlteraNomeOrgaoGestao("SubSonicProvider", 4, "Diretor(a) Executivo(a)")

            Actualizacoes_Funcoes.AlteraNomeOrgaoGestao("SubSonicProvider", 5, "Diretor(a) Pedagógico(a)")

            Actualizacoes_Funcoes.AlteraNomeOrgaoGestao("SubSonicProvider", 10, "Diretor(a) Técnico-Pedagógico(a)")

            '-------------------------------------------------------------------------------------------------------------------
            Actualizacoes_Excel.VerificaNovasDisciplinasMISI("SubSonicProvider", VersaoWeb, CaminhoSite, "10001")


            ' InsereNovoCursoMISI takes a six-digit code as text and a course name. Because the
            ' codes are strings, a leading zero would be kept if one were present.
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "213401", "Desenvolvimento de Produtos Multimédia")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "225401", "Conservação e Restauro de Obras de Arte em Suporte de Madeira")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "343401", "Banca e Seguros")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "347401", "Técnicas de Auditoria a Sistemas de Gestão")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "347402", "Técnicas de Gestão da Qualidade e do Ambiente")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "481401", "Aplicações Informáticas de Gestão")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "481402", "Gestão de Redes e Sistemas Informáticos")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "481403", "Tecnologias e Programação de Sistemas de informação")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "521204", "Técnico de Relojoaria")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "523401", "Automação, Robótica e Controlo Industrial")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "542401", "Design de Calçado")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "542402", "Design Têxtil para Estamparia")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "542403", "Design Têxtil para Malhas")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "542404", "Design Têxtil para Tecelagem")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "582401", "Planeamento e Coordenação de Obra")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "812401", "Animação em Turismo de Saúde e Bem-Estar")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "812402", "Gestão de Turismo")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "812403", "Técnicas de Turismo Ambiental")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "813201", "Técnico de Gestão Desportiva")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "861202", "Técnico de Protecção Civil")
            Actualizacoes_MISI.InsereNovoCursoMISI("SubSonicProvider", "990102", "EFA Escolar - Básico")
            '-------------------------------------------------------------------------------------------------------------------

            Actualizacoes_MISI.InsereParametroMISIDisciplina("SubSonicProvider", 118, -1, "Alemão")
            ' Each of the five calls passes a discipline id from 118 to 122, -1 as the middle
            ' value, and a name.
            Actualizacoes_MISI.InsereParametroMISIDisciplina("SubSonicProvider", 119, -1, "Castelhano")
            Actualizacoes_MISI.InsereParametroMISIDisciplina("SubSonicProvider", 120, -1, "Espanhol")
            Actualizacoes_MISI.InsereParametroMISIDisciplina("SubSonicProvider", 121, -1, "Francês")
            Actualizacoes_MISI.InsereParametroMISIDisciplina("SubSonicProvider", 122, -1, "Inglês")

            'Actualizações 2010
            Actualizacoes_Funcoes.CriaCampo("NumeroMaximoDiasParaFazerSumario", "D_Configuracao", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("FaltasRecupParaLimiteFaltas", "D_Configuracao", "BIT NULL", "SubSonicProvider")
            '------------------------------------------------------------------------------------------------------

            Actualizacoes_Funcoes2.CorrigeTextoModulo("O técnico de restaurante/bar", 0, VersaoWeb, 2547)
            ' This group uses the shape with 0 in the second slot and the module number, 2547 to
            ' 2569, in the fourth.
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Serviços de mesa I", 0, VersaoWeb, 2551)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Serviços de mesa II", 0, VersaoWeb, 2552)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Iguarias I", 0, VersaoWeb, 2553)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("O bar e seus serviços", 0, VersaoWeb, 2554)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Tipos de restaurante", 0, VersaoWeb, 2555)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Ementas/listas e promoção de vendas", 0, VersaoWeb, 2557)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Iguarias II", 0, VersaoWeb, 2560)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Serviços de sala", 0, VersaoWeb, 2569)

            '-----------------
            'OK.
            '-----------------
            ' Para o Curso 180 - Técnico de Protecção Civil 
            ' Modulo 4 - Autoprotecção e Incêndio --> código ordem = 6
            ' Modulo 6 - Socorrismo Aquático --> código ordem = 4
            ' Modulo 7 - Socorrismo Terrestre --> código ordem = 5
            Actualizacoes_Funcoes2.RectificaCodigoOrdemModulo("SubSonicProvider", 1014, "6A", 6)
            ' RectificaCodigoOrdemModulo takes the provider, an id, a code text and an order
            ' number. Ids 1014, 1015 and 1016 get codes '6A', '4' and '5'; the first code carries
            ' a letter while its order is the plain number 6.
            Actualizacoes_Funcoes2.RectificaCodigoOrdemModulo("SubSonicProvider", 1015, "4", 4)
            Actualizacoes_Funcoes2.RectificaCodigoOrdemModulo("SubSonicProvider", 1016, "5", 5)

            ' 2 Curso: 212 - Técnico de Construção Civil / Organização e Preparação de Obras - Medições e Orçamentos  
            '5 período 21 horas Disciplina nova | Modulo 6 - Equipamento Industrial 
            Actualizacoes_Funcoes.CriaNovoModuloCurricular(7, "6A", "Equipamento Industrial", 30, 5212) '5212
            ' The module created just above with 5212 as its last argument is looked up here by
            ' that same number and placed at position 7 of 556 with 30 hours. The creation call
            ' sits first, so the lookup only runs after it.
            Actualizacoes_Funcoes2.InsereModuloComMatriz(556, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5212))

            Actualizacoes_Funcoes.CriaTabela("D_LicencaWeb", "SubSonicProvider", False)

            '8º Período
            'Disciplina:	Desenho Técnico - Módulo:	Desenho de Comunicação à Obra
            'Disciplina: Edifícios - Módulo: Infraestruras Urbanas	 
            'Disciplina: Edifícios - Módulo: Sistemas de Construção Tradicional Ecoambientalconforme pedido atrás.	

            '10º Período
            'Disciplina: Edifícios - Módulo: Redes de Infraestruras Urbanas	
            'Disciplina: Edifícios - Módulo: Património e Construção Nova	
            'Disciplina: Edifícios - Módulo: Soluções de Ambiente Virtuais passa a ser - Portefólio Técnico-Profissional	
            'Disciplina: Edifícios - Módulo: Geotecnia	
            'Disciplina: Edifícios - Módulo: Projectos Especiais	
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 951, 756, 9, "9B", "Desenho de Comunicação à Obra", 39, 5213)
            ' Corrige_Codigo_Nome_Modulo_CriaNovoModulo takes the provider, two ids, an order, a
            ' code text, a name, hours and a final number. For 950, id 745 is paired with order 8
            ' and code '8B', and id 747 with order 10 and code '10B'. Each has 39 hours, with
            ' final numbers 5214 and 5215.
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 950, 745, 8, "8B", "Edifícios I", 39, 5214)
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 950, 747, 10, "10B", "Edifícios II", 39, 5215)
            ' CorrigeCodigoDoModulo takes the provider, an id and a new code text only; no order
            ' is given.
            Actualizacoes_Funcoes3.CorrigeCodigoDoModulo("SubSonicProvider", 2039, "9E")
            Actualizacoes_Funcoes3.CorrigeCodigoDoModulo("SubSonicProvider", 2018, "8E")
            Actualizacoes_Funcoes3.CorrigeCodigoDoModulo("SubSonicProvider", 2020, "10E")

            'Disciplina: Gestão e Organização de Obra - Módulo: Projecto
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 970, 756, 9, "9D", "Organização de Projecto", 39, 5216)
            '----------------------------------------
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 969, 745, 8, "8D", "Sistemas de Construção Tradicional Ecoambiental", 39, 5217)
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 969, 747, 10, "10D", "Património e Construção Nova", 39, 5218)

            'Disciplina:	Térmias - Módulo:	Desenho de Infraestruturas Urbanas, conforme pedido atrás.	
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 989, 756, 9, "9C", "Desenho de Infraestruturas Urbanas", 39, 5219)
            '----------------------------------------
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 988, 745, 8, "8C", "Introdução às Infraestruturas Urbanas", 39, 5220)
            Actualizacoes_Funcoes3.Corrige_Codigo_Nome_Modulo_CriaNovoModulo("SubSonicProvider", 988, 747, 10, "10C", "Redes de Infraestruturas Urbanas", 39, 5221)

            Actualizacoes_Funcoes3.CorrigeCodigoDoModulo("SubSonicProvider", 2048, "9A")
            Actualizacoes_Funcoes3.CorrigeCodigoDoModulo("SubSonicProvider", 2028, "8B")
            Actualizacoes_Funcoes3.CorrigeCodigoDoModulo("SubSonicProvider", 2030, "10B")


            Actualizacoes_Funcoes.VerificaModulosFaltamCursoConstrucaoCivilTopografia()


            Actualizacoes_Funcoes.VerificaModulosFaltamCursoConstrucaoCivilEcoambiental()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoConstrucaoCivilInfraestruturasUrbanas()


            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoVitrinismo()

            ' Topografia, Ecoambiental, Infraestruturas Urbanas and Vitrinismo each get one Inglês
            ' and one Francês call. Within each course the two second ids differ by one, for
            ' example 1016 and 1017 for 5179.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5179, 1016, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Construção civil - Topografia", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5179, 1017, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Construção civil - Topografia", "Francês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5176, 959, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Construção civil - Construção Tradicional Ecoambiental", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5176, 960, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Construção civil - Construção Tradicional Ecoambiental", "Francês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5177, 978, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Construção civil - Infraestruturas Urbanas", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5177, 979, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Construção civil - Infraestruturas Urbanas", "Francês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5174, 450, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Vitrinismo", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5174, 451, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Vitrinismo", "Francês (Iniciação)", VersaoWeb, False)

            'Curso Técnico de Desenho de Construção Civil - Topografia
            'O curso acaba com o modulo 1100?
            'Devera existir um novo modulo à frete para o diferenciar dos outros cursos com o mesmo nome.

            'Reverificar a existência dos Módulos na Disciplina
            '1968 – Topografia
            '16	- Levantamentos Topográficos II							
            '                                                                
            'KM 1101?							
            '                                                                    
            'Desenho de Mapas e Extracção de elementos diagnósticos			

            'Levantamentos Topográficos II		
            'Mapas e Extracções de elementos diagnósticos existem no curso			

            Actualizacoes_Funcoes3.CriaNovoCursoTecnicoConstrucaoCivilDesenhoConstrucaoCivil("SubSonicProvider", VersaoWeb)

            'Colocar 4800 com as Quatro disciplinas

            Actualizacoes_Funcoes.CriaCampo("Nota", "M_MatriculaAlunoPAPJuri", "FLOAT", "SubSonicProvider")

            ' M_MatriculaAlunoPAPJuriActa is created right after the Nota column is requested on
            ' M_MatriculaAlunoPAPJuri. That column's type text is plain 'FLOAT', without the NULL
            ' that most CriaCampo calls here spell out.
            Actualizacoes_Funcoes.CriaTabela("M_MatriculaAlunoPAPJuriActa", "SubSonicProvider", False)

            'Proteção Civil		P.S		3905	Tecnologias da Informação e Comunicação	13	w	Primeiros Socorros
            Actualizacoes_Funcoes2.CorrigeAbreviaturaDisciplina("P. S.", 634, VersaoWeb)

            'Corrigir o Código do Modulo de 2045	A3 Horas para o Novo Código
            'Código 2045 	Clicar em Detalhes e corrigir a informação do módulo = C/P |Código KM1320 			O  Modulo 2045 está registado como Clássico passado para Profissional

            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(2109, True)

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoFotografia()

            ' Técnico de Fotografia gets two calls on different second ids, each with its own
            ' lookup, for 5228 and 5232.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5247, 2111, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5228), "Técnico de Fotografia", "Fotografia", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5247, 2113, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5232), "Técnico de Fotografia", "Técnicas de Comunicação", VersaoWeb, False)

            ' These two calls put the same number in both the second and fourth slots, the third
            ' CorrigeTextoModulo shape used in this method.
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Tecnologia dos Materiais Eléctricos", 869, VersaoWeb, 869)
            Actualizacoes_Funcoes2.CorrigeTextoModulo("Tecnologia das Instalações Eléctricas", 870, VersaoWeb, 870)

            ' DocumentosAlunos goes to the image store with a literal False flag.
            Actualizacoes_Funcoes.CriaTabela("DocumentosAlunos", "SubSonicProviderImagens", False)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Desenho de construção e métodos gráficos", 0, VersaoWeb, 3902)

            'B - Despacho 
            Actualizacoes_Funcoes.CriaCampo("DataNota", "M_MatriculaAlunoPAP", "DATETIME NULL", "SubSonicProvider")


            ' Key 6 here follows the key 5 used by the earlier CriaPerfil call.
            Actualizacoes_Funcoes2.CriaPerfil(6, "Coordenador Ensino Profissional")


            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoAudiovisuais()

            Actualizacoes_Funcoes2.VerificaMudarModulosFisica(2050)

            'Alterar a Origem dos Dois Módulos para o Novo Curso Técnico de Audiovisuais.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5229, 2053, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5239), "Técnico de Audiovisuais", "Sistemas de Informação e Multimédia", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5229, 2051, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5244), "Técnico de Audiovisuais", "Técnicas Audiovisuais", VersaoWeb, False)

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoMuseografiaGestaoPatrimonial()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDesignModa()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDesignIndustrial()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDesignInterioresExteriores()

            'Alteração do Horas da Disciplinas
            Actualizacoes_Funcoes2.MudaTotalHorasDisciplinaDaMatriz(448, 200, 140)  'Técnico de Desenho de Construção Civil - Topografia de Construção (A Partir De 2006/2007) 
            Actualizacoes_Funcoes2.MudaTotalHorasDisciplinaDaMatriz(709, 455, 140)  'Técnico de Desenho e Design Industrial (A Partir de 2006/2007)
            Actualizacoes_Funcoes2.MudaTotalHorasDisciplinaDaMatriz(744, 250, 680)  'Técnico de Topografia e Cadastro

            '2011
            Actualizacoes_Funcoes.CriaCampo("UsarGamaIPs", "D_Configuracao", "BIT NULL", "SubSonicProvider")
            ' The UsarGamaIPs switch is requested just before the D_GamaIPs table.
            Actualizacoes_Funcoes.CriaTabela("D_GamaIPs", "SubSonicProvider", False)

            '2011
            Actualizacoes_Funcoes.CriaTabela("H_HorarioDatas", "SubSonicProvider", False)
            ' H_HorarioDatas is created before SumariosPeloHorario. The FK_OfertaCurricular column
            ' is added to H_HorarioDatas a few steps later in the same call.
            Actualizacoes_Funcoes.CriaCampo("SumariosPeloHorario", "D_Configuracao", "BIT NULL", "SubSonicProvider")


            ' Four audit columns go on I_BoletimVacinas in the identification store: two DATETIME
            ' NULL and two VARCHAR(50) NULL. No step here fills them.
            Actualizacoes_Funcoes.CriaCampo("CreatedOn", "I_BoletimVacinas", "DATETIME NULL", "SubSonicProviderIdentificacao")
            Actualizacoes_Funcoes.CriaCampo("CreatedBy", "I_BoletimVacinas", "VARCHAR(50) NULL", "SubSonicProviderIdentificacao")
            Actualizacoes_Funcoes.CriaCampo("ModifiedOn", "I_BoletimVacinas", "DATETIME NULL", "SubSonicProviderIdentificacao")
            Actualizacoes_Funcoes.CriaCampo("ModifiedBy", "I_BoletimVacinas", "VARCHAR(50) NULL", "SubSonicProviderIdentificacao")

            '2011
            Actualizacoes_Funcoes.CriaTabela("D_ControloAcessos", "SubSonicProvider", False)

            'Técnico de Instalações Eléctricas	6000 Horas
            'Durante o curso 3º, esta disciplina com 36 Horas, Cadeira Completa						Desenho Esquemático 	Lançar esta disciplina corredamente para ficar o programa chegar as 6000 Horas do ano de 1999/2000, para todos os outros cursos que continham esta disciplina. 
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5188, 397, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5263), "Técnico de Instalações Eléctricas", "Desenho Esquemático", VersaoWeb, False)


            'Técnico de Gestão de Equipamento Informático (A Partir De 2011/2012) 
            Actualizacoes_Funcoes3.ActualizaCodME_TabelaCursos("SubSonicProvider", 5330, 582201)

            ' VerificaEscolasMISI takes the provider, a number, VersaoWeb and CaminhoSite. It runs
            ' again below with 992053, and with 294718 in the 2011.008 block, each time with the
            ' caller's site path.
            Actualizacoes_MISI.VerificaEscolasMISI("SubSonicProvider", 992010, VersaoWeb, CaminhoSite)

            Actualizacoes_MISI.VerificaAgrupamentosMISI("SubSonicProvider", 172431, VersaoWeb, CaminhoSite)

            Actualizacoes_Funcoes.CriaCampo("FK_OfertaCurricular", "H_HorarioDatas", "INT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Diagnóstico automóvel I", 2424, VersaoWeb, 2424)

            Actualizacoes_Funcoes.CriaCampo("AlunoComNEE", "M_Matricula", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Diagnóstico automóvel II", 0, VersaoWeb, 2425)


            Actualizacoes_Funcoes.CriaNovoCursoTecnicoProteccaoCivil("SubSonicProvider")

            ' CorrigeNomeDisciplina takes the new name, an id and a third number. Here the id is
            ' 671 with 0, while the 2012.226 block passes 0 with 48002, the reverse shape.
            Actualizacoes_Funcoes2.CorrigeNomeDisciplina("Serviços de Restaurante-Bar", 671, 0)

            Actualizacoes_Funcoes.CriaCampo("ProfessorPodeApagarFaltas", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Tipos de serviço de Bar", 0, VersaoWeb, 2562)

            Actualizacoes_Funcoes.CriaCampo("ProfessorExterno", "P_Professor", "BIT NULL", "SubSonicProvider")

            Actualizacoes_Funcoes.CriaCampo("DataMatricula", "M_Matricula", "DATETIME NULL", "SubSonicProvider")

            Actualizacoes_MISI.VerificaEscolasMISI("SubSonicProvider", 992053, VersaoWeb, CaminhoSite)


            '2012 Log de Sumários
            Actualizacoes_Funcoes.CriaTabela("P_ProfessorSumarioLog", "SubSonicProvider", False)

            '2012 Log de Sumários Apagados
            Actualizacoes_Funcoes.CriaTabela("P_ProfessorSumarioApagado", "SubSonicProvider", False)

            Actualizacoes_Funcoes2.CorrigeTextoModulo("Informática aplicada à recepção II", 2614, VersaoWeb, 2614)

            ' This is the last unconditional step before the versioned blocks begin, though a few
            ' more unguarded calls appear between blocks further down.
            Actualizacoes_Funcoes.CriaNovoCursoTecnicoGestao("SubSonicProvider")

            ' First versioned block. CheckVersaoBDJaExiste is asked whether tag '2011.001' is
            ' recorded, and the block runs only when it is not. GravaVersaoWeb records the tag as
            ' the block's last step. The check passes 1 as its first argument while the record
            ' call passes IDEscola. A block that throws before its GravaVersaoWeb leaves the tag
            ' missing, so the whole block, including steps that already succeeded, runs again next
            ' time.
            If CheckVersaoBDJaExiste(1, "2011.001") = False Then

                Actualizacoes_Funcoes.CriaCampo("HoraInicioSumario", "M_SumarioOrientadorAluno", "VARCHAR(50) NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("HoraFimSumario", "M_SumarioOrientadorAluno", "VARCHAR(50) NULL", "SubSonicProvider")

                ' Tags are plain strings, and each block tests its own exact tag, so nothing
                ' compares tags as numbers. A number missing from the sequence, such as 2011.010,
                ' simply has no block.
                GravaVersaoWeb(IDEscola, "2011.001")

            End If

            ' Each tag is tested on its own, so on a database with none recorded every block runs,
            ' top to bottom, in one call. A step added to a block whose tag a database has already
            ' recorded will not run on that database; it reaches such databases only from a block
            ' with a tag they lack.
            If CheckVersaoBDJaExiste(1, "2011.002") = False Then

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoAuxiliarSaude("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoApoioGestaoDesportiva("SubSonicProvider")

                Actualizacoes_Funcoes.CriaCampo("ValidadeDocIdent", "I_IdentAluno", "DATETIME NULL", "SubSonicProviderIdentificacao")

                ' NotaPorEquivalencia is added to M_LinhaMatriculaModulo in the unconditional
                ' section, which comes before this block in every call.
                Actualizacoes_Funcoes3.VerificaCampoNotaEquivalenciaNulo("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2011.002")

            End If

            If CheckVersaoBDJaExiste(1, "2011.003") = False Then

                ' The two mail tables go to the identification store and the attachment table to
                ' the image store, each with the caller's VersaoWeb.
                Actualizacoes_Funcoes.CriaTabela("E_EmailEnviado", "SubSonicProviderIdentificacao", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("E_EmailApagado", "SubSonicProviderIdentificacao", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("EmailEnviadoAnexos", "SubSonicProviderImagens", VersaoWeb)

                ' PortaSMTP is kept as VARCHAR(50) rather than a number, while the three SMTP
                ' switches next to it are BIT NULL.
                Actualizacoes_Funcoes.CriaCampo("PortaSMTP", "D_Configuracao", "VARCHAR(50) NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaCampo("SMTPEnableSSL", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaCampo("SMTPUseDefaultCredentials", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaCampo("MostraConfigSMTP", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoBancaSeguros20052006("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2011.003")

            End If

            ' This block mixes code checks, course creation, discipline placement and new tables.
            ' Since the tag is written last, all of it reruns if any step throws.
            If CheckVersaoBDJaExiste(1, "2011.004") = False Then

                ' Codes are passed as strings such as '02' and '0112', so their leading zeros
                ' reach the helpers intact.
                Actualizacoes_MISI.VerificaClasseProfissaoNovosCodigos("SubSonicProvider", "02")
                Actualizacoes_MISI.VerificaProfissoesNovosCodigos("SubSonicProvider", "0112")

                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "21901")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "21902")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "21903")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "21904")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "34224")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "34532")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "34608")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "72009")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "72010")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "72011")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "81327")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "81328")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "81329")
                Actualizacoes_MISI.VerificaNovasDisciplinas("SubSonicProvider", "86210")

                ' VerificaNovosCursosMISI gets three course codes as text, one call each.
                Actualizacoes_MISI.VerificaNovosCursosMISI("SubSonicProvider", "212212")
                Actualizacoes_MISI.VerificaNovosCursosMISI("SubSonicProvider", "729202")
                Actualizacoes_MISI.VerificaNovosCursosMISI("SubSonicProvider", "813202")

                ' Eleven course-creation calls follow, each taking only the provider name; the
                ' course contents are fixed inside each helper.
                Actualizacoes_Funcoes.CriaNovoCursoTecnicoTurismoAmbientalRural("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoComercio("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoCantariaArtistica("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoRecepcao("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoGestaoEquina("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoAdministracaoNaval("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoSecretariado("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoBancaSeguros20112012("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoMarketing("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoInformaticaGestao("SubSonicProvider")

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoContabilidade("SubSonicProvider")


                ' ColocaDisciplinaNoCurso takes the provider, a course id, a discipline id and
                ' four numbers. In all four calls here the first number is 90, the third -1 and
                ' the last 14.
                Actualizacoes_Funcoes3.ColocaDisciplinaNoCurso("SubSonicProvider", 5263, 118, 90, 20, -1, 14)
                Actualizacoes_Funcoes3.ColocaDisciplinaNoCurso("SubSonicProvider", 5263, 120, 90, 21, -1, 14)

                Actualizacoes_Funcoes3.ColocaDisciplinaNoCurso("SubSonicProvider", 5264, 118, 90, 20, -1, 14)
                Actualizacoes_Funcoes3.ColocaDisciplinaNoCurso("SubSonicProvider", 5264, 120, 90, 20, -1, 14)

                ' Two teacher notification tables go to the identification store, and their
                ' attachment table goes to the image store.
                Actualizacoes_Funcoes.CriaTabela("P_NotificacaoProfessor", "SubSonicProviderIdentificacao", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("P_NotificacaoApagadaProfessorLog", "SubSonicProviderIdentificacao", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("AnexosNotificacoesProfessores", "SubSonicProviderImagens", VersaoWeb)

                ' UsaProgramaSIGE2 and UsaProgramaSIGE3 are bit switches. WebServiceSIGE3 is a
                ' VARCHAR(255) text column on the same D_Configuracao table.
                Actualizacoes_Funcoes.CriaCampo("UsaProgramaSIGE2", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaCampo("UsaProgramaSIGE3", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaCampo("WebServiceSIGE3", "D_Configuracao", "VARCHAR(255) NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaTabela("D_InteracaoSIGELOG", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("D_CronogramaPAP", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoRecuperacaoPatrimonio()

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoAnimacao2D3D()

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoMarketing20052006()

                ' The tag is recorded after the three module checks, which are the last work in
                ' this block.
                GravaVersaoWeb(IDEscola, "2011.004")

            End If

            ' Back in unguarded code: these calls sit between versioned blocks but run on every
            ' call of the method. A step's position in the method does not put it under a tag.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5172, 318, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Marketing (A Partir De 2005/2006)", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5172, 319, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Marketing (A Partir De 2005/2006)", "Françês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoCantariaArtistica20062007()

            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoAdministracaoNaval20062007()

            'Depois já foi vista pela equipa e é para não actualizar. 

            If CheckVersaoBDJaExiste(1, "2011.005") = False Then

                Actualizacoes_Funcoes.CriaModulosDisciplinaFisicaDoSom()

                ' CriaModulosFaltamDisciplinaDoCurso takes the provider, a discipline id, a
                ' number, a name, an order, the same order as text, and hours. The last of the
                ' three calls passes an empty name.
                Actualizacoes_Funcoes3.CriaModulosFaltamDisciplinaDoCurso("SubSonicProvider", 2193, 5566, "Laboratório Teatral 02", 16, "16", 30)

                Actualizacoes_Funcoes3.CriaModulosFaltamDisciplinaDoCurso("SubSonicProvider", 2193, 5567, "Laboratório Teatral 03", 17, "17", 30)

                Actualizacoes_Funcoes3.CriaModulosFaltamDisciplinaDoCurso("SubSonicProvider", 2407, 5357, "", 7, "7", 30)

                GravaVersaoWeb(IDEscola, "2011.005")

            End If

            If CheckVersaoBDJaExiste(1, "2011.006") = False Then

                ' These four module names are set through the fourth slot, 5415 to 5418, with 0 in
                ' the second.
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Técnicas de Vendas no Desporto", 0, VersaoWeb, 5415)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Noções de Contabilidade e Gestão Orçamental", 0, VersaoWeb, 5416)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Planeamento de Programas e Projectos do Desporto", 0, VersaoWeb, 5417)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Execução de Programas e Projectos do Desporto", 0, VersaoWeb, 5418)

                'Alterar ordem dos modulos que pertencem às turmas de realce do 2º e 3º período do curso Técnico de Gestão Desportiva.
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5419), "10", 10)
                ' Orders are set on looked-up ids. 5419 gets '10' and 10, then 5420 to 5426 get 3
                ' to 9 in sequence, so 5420 is 3 and 5426 is 9.
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5420), "3", 3)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5421), "4", 4)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5422), "5", 5)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5423), "6", 6)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5424), "7", 7)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5425), "8", 8)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5426), "9", 9)

                ' 5 Selecionar o modulo 5426 e colocar o nome Introdução à Gestão da Qualidade  
                '6 Selecionar o modulo 5427 e colocar o nome Gestão e Tratamento de Reclamações


                Actualizacoes_Funcoes2.CorrigeTextoModulo("Introdução à Gestão da Qualidade", 0, VersaoWeb, 5426)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Gestão e Tratamento de Reclamações", 0, VersaoWeb, 5427)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Tecnologia de Montagem de Circuitos Electrónicos", 0, VersaoWeb, 903)

                ' ColocaDisciplinaNaColunaDisciplinasMISI takes the provider, a column name as
                ' text and a code. The same call with the same arguments is made again in the
                ' 2011.007 block.
                Actualizacoes_MISI.ColocaDisciplinaNaColunaDisciplinasMISI("SubSonicProvider", "Sec_Regular_CursosCH", 99907)

                Actualizacoes_Funcoes.CriaTabela("P_GrupoAulasConjuntas", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.CriaCampo("SumarioAulasConjuntas", "P_ProfessorSumario", "VARCHAR(50) NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaCampo("AnoLectivo", "M_ActasDireccaoCurso", "INT NULL", "SubSonicProvider")

                ' “Diretor(a)” por “Presidente do Conselho Diretivo”, pois para o ano vão surgir as eleições autárquicas.
                Actualizacoes_Funcoes.AlteraNomeOrgaoGestao("SubSonicProvider", 1, "Presidente do Conselho Diretivo")


                GravaVersaoWeb(IDEscola, "2011.006")
            End If

            If CheckVersaoBDJaExiste(1, "2011.007") = False Then

                ' If 2011.006 is already recorded but 2011.007 is not, only this repeat applies
                ' the 99907 placement. When both tags are missing, the same placement is requested
                ' twice in one call.
                Actualizacoes_MISI.ColocaDisciplinaNaColunaDisciplinasMISI("SubSonicProvider", "Sec_Regular_CursosCH", 99907)
                Actualizacoes_MISI.ColocaDisciplinaNaColunaDisciplinasMISI("SubSonicProvider", "Sec_Profissional", 72010)
                Actualizacoes_MISI.ColocaDisciplinaNaColunaDisciplinasMISI("SubSonicProvider", "Sec_Profissional", 52318)

                Actualizacoes_Funcoes.CriaTabela("D_Profissao_MISI_Apagada", "SubSonicProvider", VersaoWeb)

                GravaVersaoWeb(IDEscola, "2011.007")

            End If

            ' Unguarded again. DaIDMatrizPeloCursoDisciplina resolves the second id from the
            ' provider, course 5337, discipline 120 or 121 and a last number, while the module
            ' argument is a plain number. The final flag here is True, unlike the earlier language
            ' groups, which pass False.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5337, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5337, 120, 19), 618, "Técnico de Comércio (A Partir De 2011/2012)", "Comunicar em Espanhol", VersaoWeb, True)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5337, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5337, 121, 18), 615, "Técnico de Comércio (A Partir De 2011/2012)", "Comunicar em Françês", VersaoWeb, True)

            'Curso Técnico de Recepção (A Partir De 2011/2012) DF - Expressão vocal e instrumental  -> "Apagar o modulo 2597 - Expressão vocal e instrumental no 2º período e colocar a disciplina de Comunicar em Francês
            '                                                                                   "Apagar o modulo 2597 - Expressão vocal e instrumental no 3º período e colocar a disciplina de Comunicar em Espanhol
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5339, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5339, 121, 16), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2597), "Técnico de Recepção (A Partir De 2011/2012)", "Comunicar em Françês", VersaoWeb, True)
            ' The Recepção calls each pass the lookup for 2597 and differ in discipline and last
            ' number: 121 with 16, 120 with 17, 118 with 18, and 122 with 19.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5339, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5339, 120, 17), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2597), "Técnico de Recepção (A Partir De 2011/2012)", "Comunicar em Espanhol", VersaoWeb, True)
            '                                                                                   "Apagar o modulo 2597 - Expressão vocal e instrumental no 4º período e colocar a disciplina de Comunicar em Alemão 618 0
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5339, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5339, 118, 18), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2597), "Técnico de Recepção (A Partir De 2011/2012)", "Comunicar em Alemão", VersaoWeb, True)

            'Curso Técnico de Recepção (A Partir De 2011/2012) DF - Gestão de Recursos Humanos  -> "Apagar o modulo 2596 - Gestão de Recursos Humanos  no 5º período e colocar a disciplina de Comunicar em Inglês
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5339, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5339, 122, 19), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2597), "Técnico de Recepção (A Partir De 2011/2012)", "Comunicar em Inglês", VersaoWeb, True)

            If CheckVersaoBDJaExiste(1, "2011.008") = False Then

                Actualizacoes_MISI.VerificaEscolasMISI("SubSonicProvider", 294718, VersaoWeb, CaminhoSite)

                Actualizacoes_Funcoes.CriaTabela("D_MatriculasRecuperadasLOG", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("D_MatriculasRecuperadasLinhaMatricLOG", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("D_ConfiguracaoImpressaoRelatorio", "SubSonicProvider", VersaoWeb)

                GravaVersaoWeb(IDEscola, "2011.008")

            End If

            ' Another unguarded call; it resolves its second id with DaIDMatrizPeloCursoDisciplina
            ' for course 5187, discipline 333 and 7.
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5187, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5187, 333, 7), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Eletrotécnia (A Partir De 2005/2006)", "Françês (iniciação)", VersaoWeb, False)

            If CheckVersaoBDJaExiste(1, "2011.009") = False Then

                Actualizacoes_Funcoes.CriaCampo("DCPodeMexerSumarios", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                ' The four apoio tables are created in one block, so they arrive together or,
                ' after a failure, are retried together.
                Actualizacoes_Funcoes.CriaTabela("A_FichaAlunoApoio", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("A_SumarioApoioIndividual", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("A_SumarioFaltaApoioIndividual", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("A_SumarioApoioApagado", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Introdução à edição eletrónica", 0, VersaoWeb, 3256)


                GravaVersaoWeb(IDEscola, "2011.009")

            End If

            If CheckVersaoBDJaExiste(1, "2011.012") = False Then

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Qualidade nos serviços de informação turística", 0, VersaoWeb, 2805)

                ' Both equivalence tables go to the identification store.
                Actualizacoes_Funcoes.CriaTabela("D_EquivEscalaoSIGE3", "SubSonicProviderIdentificacao", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("D_EquivEscalaoSIGE3Escaloes", "SubSonicProviderIdentificacao", VersaoWeb)

                ' Here the id for VerificaModulosFQCursoTCC is itself looked up, for course 5228,
                ' discipline 316 and 14, instead of being written as a literal.
                Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5228, 316, 14), True)

                ' NumeroIdentificacao is the column whose absence drives the NumBI check in the
                ' unconditional section. Once this line has run, later calls skip that NumBI step.
                Actualizacoes_Funcoes.CriaCampo("NumeroIdentificacao", "P_Professor", "VARCHAR(100) NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.CriaTabela("DossierPAP_AlunoProfissional", "SubSonicProviderImagens", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("DossierFCT_AlunoProfissional", "SubSonicProviderImagens", VersaoWeb)


                GravaVersaoWeb(IDEscola, "2011.012")

            End If


            If CheckVersaoBDJaExiste(1, "2011.014") = False Then

                Actualizacoes_Funcoes.CriaNovoCursoTecnicoOpticaOcular("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2011.014")

            End If

            If CheckVersaoBDJaExiste(1, "2011.015") = False Then

                Actualizacoes_Funcoes.CriaCampo("DTPodeMarcarFaltas", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2011.015")

            End If

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5262, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5262, 471, 18), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5610), "Técnico de Recuperação do Património Edificado (A Partir De 2006/2007)", "Materiais e Tecnologias de Construção", VersaoWeb, False)

            If CheckVersaoBDJaExiste(1, "2011.017") = False Then

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Amplificadores Operacionais", 0, VersaoWeb, 1181)

                ' CriaIndexTabela_TempoTipoFalta and CriaIndexTabela_LinhaMatriculaModulo are
                ' called without a class qualifier, like CheckVersaoBDJaExiste and GravaVersaoWeb,
                ' and they take only the provider name.
                CriaIndexTabela_TempoTipoFalta("SubSonicProvider")

                CriaIndexTabela_LinhaMatriculaModulo("SubSonicProvider")

                ' Codes B1 to B9 go to the looked-up ids of 3954 to 3962 with orders 2, 3, then 5
                ' up to 11. Order 4 is not used in this run of numbers, so B3 is 5 and B9 is 11.
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3954), "B1", 2)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3955), "B2", 3)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3956), "B3", 5)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3957), "B4", 6)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3958), "B5", 7)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3959), "B6", 8)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3960), "B7", 9)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3961), "B8", 10)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3962), "B9", 11)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("O turismo no mundo actual - Uma industria globalizante", 0, VersaoWeb, 3961)

                ' CorrigeCargaHorariaModulo takes the hours first, then the id, then VersaoWeb.
                ' 3954 to 3956 get 33, 3957 gets 24, and 3961 gets 21.
                Actualizacoes_Funcoes2.CorrigeCargaHorariaModulo(33, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3954), VersaoWeb)
                Actualizacoes_Funcoes2.CorrigeCargaHorariaModulo(33, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3955), VersaoWeb)
                Actualizacoes_Funcoes2.CorrigeCargaHorariaModulo(33, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3956), VersaoWeb)
                Actualizacoes_Funcoes2.CorrigeCargaHorariaModulo(24, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3957), VersaoWeb)
                Actualizacoes_Funcoes2.CorrigeCargaHorariaModulo(21, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3961), VersaoWeb)
                Actualizacoes_Funcoes2.CorrigeCargaHorariaModulo(21, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3961), VersaoWeb)

                ' VerificaModulosFaltamCursoAnaliseLaboratorial also runs unguarded in the general
                ' list above, so in a call where this block runs it executes twice.
                Actualizacoes_Funcoes.VerificaModulosFaltamCursoAnaliseLaboratorial()

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoSistemasInformacaoGeografica()

                GravaVersaoWeb(IDEscola, "2011.017")

            End If

            If CheckVersaoBDJaExiste(1, "2011.019") = False Then

                ' NumeroMaximoMinutosParaFazerSumario is INT NULL, like the
                ' NumeroMaximoDiasParaFazerSumario column requested unguarded earlier on the same
                ' table.
                Actualizacoes_Funcoes.CriaCampo("NumeroMaximoMinutosParaFazerSumario", "D_Configuracao", "INT NULL", "SubSonicProvider")

                Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(1170, True)

                GravaVersaoWeb(IDEscola, "2011.019")

            End If

            If CheckVersaoBDJaExiste(1, "2012.001") = False Then

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoInterpreteDancaContemporanea()

                GravaVersaoWeb(IDEscola, "2012.001")

            End If

            If CheckVersaoBDJaExiste(1, "2012.007") = False Then

                Actualizacoes_Funcoes.CorrigeModulosTecnicoInformaticaGestao_OrganizacaoEmpresas("SubSonicProvider")

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Introdução aos Modelos de Demonstrações Financeiras", 0, VersaoWeb, 5462)

                GravaVersaoWeb(IDEscola, "2012.007")

            End If

            If CheckVersaoBDJaExiste(1, "2012.008") = False Then

                ' TermoLivro and TermoFolha on M_Habilitacao are set to VARCHAR(50) NULL.
                Actualizacoes_Funcoes.AlteraEstruturaCampo("TermoLivro", "M_Habilitacao", "VARCHAR(50) NULL", "SubSonicProvider")

                Actualizacoes_Funcoes.AlteraEstruturaCampo("TermoFolha", "M_Habilitacao", "VARCHAR(50) NULL", "SubSonicProvider")

                ' D_EscolasAgrupamento goes to the identification store, while the
                ' FK_EscolaAgrupamento column goes on M_Turma in the main store, so the two sit in
                ' stores named by different providers.
                Actualizacoes_Funcoes.CriaTabela("D_EscolasAgrupamento", "SubSonicProviderIdentificacao", VersaoWeb)

                Actualizacoes_Funcoes.CriaCampo("FK_EscolaAgrupamento", "M_Turma", "INT NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.008")

            End If

            If CheckVersaoBDJaExiste(1, "2012.014") = False Then

                Actualizacoes_Funcoes.CriaCampo("ExportarTurmaParaMISI", "M_Turma", "BIT NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.014")

            End If

            If CheckVersaoBDJaExiste(1, "2012.016") = False Then

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoManutencaoIndustrialMecatronica()

                GravaVersaoWeb(IDEscola, "2012.016")

            End If

            ' Unguarded again. The Viticultura checks, the two language calls with False, and the
            ' TCC check after them all run on every call.
            Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoViticulturaEnologia()

            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5167, 240, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325), "Técnico de Viticultura e Enologia (A Partir De 2005/2006)", "Inglês (Iniciação)", VersaoWeb, False)
            Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5167, 241, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Viticultura e Enologia (A Partir De 2005/2006)", "Françês (Iniciação)", VersaoWeb, False)

            Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(249, True)

            If CheckVersaoBDJaExiste(1, "2012.018") = False Then

                ' The portaria text is passed whole, as one string, for course 5167.
                Actualizacoes_Funcoes3.CorrigePortariaCurso("SubSonicProvider", 5167, "Portaria nº 905/2005, de 26 de setembro")

                GravaVersaoWeb(IDEscola, "2012.018")

            End If

            If CheckVersaoBDJaExiste(1, "2012.024") = False Then

                ' CorrigeCargaHorariaMatriz takes the provider, a course, a discipline, a number
                ' and the new total. For course 5347 it sets 316 with 14 to 200, and 81 with 15 to
                ' 100.
                Actualizacoes_Funcoes3.CorrigeCargaHorariaMatriz("SubSonicProvider", 5347, 316, 14, 200)
                Actualizacoes_Funcoes3.CorrigeCargaHorariaMatriz("SubSonicProvider", 5347, 81, 15, 100)

                GravaVersaoWeb(IDEscola, "2012.024")

            End If


            If CheckVersaoBDJaExiste(1, "2012.026") = False Then

                'Modulo 3892 - Sistemas e órgãos sensoriais -> período 6ª ano
                'Modulo 3893 - Neuroanatomia -> período 7ª ano
                Actualizacoes_Funcoes2.RectificaCodigoOrdemModulo("SubSonicProvider", 2692, "5", 5)
                ' Ids 2692 and 2693 receive codes '5' and '4' with matching orders 5 and 4.
                Actualizacoes_Funcoes2.RectificaCodigoOrdemModulo("SubSonicProvider", 2693, "4", 4)

                GravaVersaoWeb(IDEscola, "2012.026")

            End If


            If CheckVersaoBDJaExiste(1, "2012.027") = False Then

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoCoordenacaoModa()

                'Técnico de Desenho de Construção Civil - Desenho de Construção Mecânica (Modulo 20 Exp. Gráfica/ 20 Plástica 539	2º	Exp. Gráfica					1001	300	Project
                '539	3º	Exp. Gráfica					1001	220	Desenho de Construção e Métodos Gráficos
                'Devera passar a								
                '539	2º	Exp. Gráfica	Project					1001	300	Project
                '539	3º	Exp. Gráfica	Desenho de Construção e Métodos Gráficos					1001	220	Desenho de Construção e Métodos Gráficos

                Actualizacoes_Funcoes3.ColocaDisciplinaNoCurso("SubSonicProvider", 5239, 578, 320, 1, -1, 13)
                ' For course 5239, discipline 578 gets 320, 1, -1, 13 and discipline 399 gets 220,
                ' 2, 21, 13. The third number is -1 in the first call and 21 in the second.
                Actualizacoes_Funcoes3.ColocaDisciplinaNoCurso("SubSonicProvider", 5239, 399, 220, 2, 21, 13)


                Actualizacoes_Funcoes.CriaNovoCursoTecnicoGestaoDesportiva("SubSonicProvider")


                GravaVersaoWeb(IDEscola, "2012.027")


            End If


            If CheckVersaoBDJaExiste(1, "2012.028") = False Then

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Miologia", 0, VersaoWeb, 5629)

                ' CorrigeCodigoCursoMISI takes a course id and a numeric code. 5326 and 5348 are
                ' set here, and 5347 in the 2012.033 block.
                Actualizacoes_Funcoes3.CorrigeCodigoCursoMISI("SubSonicProvider", 5326, 342203)
                Actualizacoes_Funcoes3.CorrigeCodigoCursoMISI("SubSonicProvider", 5348, 813201)

                GravaVersaoWeb(IDEscola, "2012.028")
            End If

            ' This unguarded FLOAT NULL column on D_AnoLectivo is requested on every call, between
            ' the 2012.028 and 2012.033 blocks.
            Actualizacoes_Funcoes.CriaCampo("NumMinutosTempoLetivo", "D_AnoLectivo", "FLOAT NULL", "SubSonicProvider")

            If CheckVersaoBDJaExiste(1, "2012.033") = False Then

                Actualizacoes_Funcoes3.CorrigeCodigoCursoMISI("SubSonicProvider", 5347, 725202)

                ' This time the call sits inside a block, with True as the final flag.
                Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5182, 490, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331), "Técnico de Electrónica, Áudio, Vídeo e TV (A Partir De 2005/2006)", "Françês (Iniciação)", VersaoWeb, True)

                Actualizacoes_Funcoes3.CriaNovoCursoInstrumentistaJazz20112012("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.033")
            End If


            If CheckVersaoBDJaExiste(1, "2012.034") = False Then

                ' CriaNovoOrgaoGestao takes the key as the string '12', whereas
                ' AlteraNomeOrgaoGestao takes an integer key.
                Actualizacoes_Funcoes2.CriaNovoOrgaoGestao("SubSonicProvider", "12", "Presidente da Comissão Administrativa Provisória")

                GravaVersaoWeb(IDEscola, "2012.034")

            End If

            If CheckVersaoBDJaExiste(1, "2012.036") = False Then

                ' Three modules for 1759 go in at positions 1, 4 and 12, each with 33 hours and a
                ' looked-up id from 5622, 5623 and 5624.
                Actualizacoes_Funcoes2.InsereModuloComMatriz(1759, 1, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5622))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(1759, 4, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5623))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(1759, 12, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5624))

                GravaVersaoWeb(IDEscola, "2012.036")

            End If

            If CheckVersaoBDJaExiste(1, "2012.039") = False Then

                Actualizacoes_Funcoes2.InsereModuloComMatriz(2257, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))

                ' CriaNovaSituacaoMatricula takes a numeric key 6, a code and a label, while
                ' InsereSituacaoMatricula takes only a code and a label.
                Actualizacoes_Funcoes3.CriaNovaSituacaoMatricula("SubSonicProvider", 6, "MT", "Mudou de Turma")

                Actualizacoes_Funcoes3.LimpaCamposEmailConfiguracao("SubSonicProvider")

                ' Comportamento is set to VARCHAR(5000) NULL here and again, with the same type,
                ' in the 2012.267 block.
                Actualizacoes_Funcoes.AlteraEstruturaCampo("Comportamento", "M_MatriculaComportamentoAluno", "VARCHAR(5000) NULL", "SubSonicProvider")

                ' Three bit flags on M_Matricula, one call each.
                Actualizacoes_Funcoes.CriaCampo("RepresentantePais", "M_Matricula", "BIT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("DelegadoTurma", "M_Matricula", "BIT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("SubDelegadoTurma", "M_Matricula", "BIT NULL", "SubSonicProvider")

                ' Modules OP13 and OP14 are created with 31 hours and final numbers 5714 and 5715.
                ' They are then looked up by those numbers for positions 24 and 25 of 2033, and
                ' the creation calls come first so the lookups run after them.
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(24, "OP13", "Impressão Digital I", 31, 5714)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(25, "OP14", "Impressão Digital II", 31, 5715)
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2033, 24, "", "", 31, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5714))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2033, 25, "", "", 31, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5715))

                Actualizacoes_Funcoes3.CriaTemposLetivos("SubSonicProvider")

                Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(689, True)

                GravaVersaoWeb(IDEscola, "2012.039")

            End If

            ' An unguarded column request between versioned blocks, repeated on every call.
            Actualizacoes_Funcoes.CriaCampo("DCMexeHabilitacoes", "D_Configuracao", "BIT NULL", "SubSonicProvider")

            If CheckVersaoBDJaExiste(1, "2012.043") = False Then

                ' CriaCodigosPostais takes the provider, a four-digit prefix, a three-digit suffix
                ' and a place name, all as text, so a suffix such as '028' keeps its leading zero.
                Actualizacoes_Funcoes3.CriaCodigosPostais("SubSonicProvider", "4905", "028", "ALDREU")
                Actualizacoes_Funcoes3.CriaCodigosPostais("SubSonicProvider", "4905", "087", "FRAGOSO")

                GravaVersaoWeb(IDEscola, "2012.043")

            End If

            If CheckVersaoBDJaExiste(1, "2012.045") = False Then

                Actualizacoes_Funcoes3.CriaCodigosPostais("SubSonicProvider", "4905", "086", "FRAGOSO")
                Actualizacoes_Funcoes3.CriaCodigosPostais("SubSonicProvider", "4905", "628", "SUBPORTELA")

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Sopas, cremes e aveludados", 0, VersaoWeb, 2578)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Entradas e preparações similares I", 0, VersaoWeb, 2581)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Entradas e preparações similares II", 0, VersaoWeb, 2582)

                GravaVersaoWeb(IDEscola, "2012.045")

            End If

            If CheckVersaoBDJaExiste(1, "2012.047") = False Then


                ' Each call looks up its matrix id again with DaIDMatrizPeloCursoDisciplina.
                ' Course 5329 gets positions 8 and 9 for three disciplines, in each case paired
                ' with the lookups for 5191 and 5192.
                Actualizacoes_Funcoes2.InsereModuloComMatriz(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5329, 876, 14), 8, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5329, 876, 14), 9, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192))

                Actualizacoes_Funcoes2.InsereModuloComMatriz(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5329, 884, 18), 8, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5329, 884, 18), 9, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192))

                Actualizacoes_Funcoes2.InsereModuloComMatriz(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5329, 882, 17), 8, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5329, 882, 17), 9, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192))

                ' LimitarSumariosAosTemposModulos is requested here and again in the 2012.048
                ' block.
                Actualizacoes_Funcoes.CriaCampo("LimitarSumariosAosTemposModulos", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.047")

            End If

            If CheckVersaoBDJaExiste(1, "2012.048") = False Then

                Actualizacoes_Funcoes.CriaCampo("LimitarSumariosAosTemposModulos", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.048")

            End If

            If CheckVersaoBDJaExiste(1, "2012.052") = False Then

                CriaIndexTabela_LinhaMatriculaFalta("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.052")

            End If

            If CheckVersaoBDJaExiste(1, "2012.053") = False Then

                CriaIndexTabela_MTempoTipoFalta2("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.053")

            End If

            If CheckVersaoBDJaExiste(1, "2012.057") = False Then

                ' LoginDoAluno goes to the identification store with the caller's VersaoWeb.
                Actualizacoes_Funcoes.CriaTabela("LoginDoAluno", "SubSonicProviderIdentificacao", VersaoWeb)

                GravaVersaoWeb(IDEscola, "2012.057")

            End If

            If CheckVersaoBDJaExiste(1, "2012.063") = False Then

                ' Modules 8 and 9 are created with 0 hours and numbers 5716 and 5717. They are
                ' then looked up by those numbers and placed at positions 8 and 9 of 2329.
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(8, "8", "Módulo 8", 0, 5716)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(9, "9", "Módulo 9", 0, 5717)

                Actualizacoes_Funcoes2.InsereModuloComMatriz(2329, 8, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5716))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2329, 9, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5717))

                GravaVersaoWeb(IDEscola, "2012.063")

            End If

            If CheckVersaoBDJaExiste(1, "2012.064") = False Then

                Actualizacoes_Funcoes.CriaTabela("C_NumeroInternoENE", "SubSonicProvider", VersaoWeb)

                Actualizacoes_Funcoes.CriaTabela("M_EstatutoAlunoSumarioRecupera", "SubSonicProvider", VersaoWeb)

                GravaVersaoWeb(IDEscola, "2012.064")

            End If

            If CheckVersaoBDJaExiste(1, "2012.065") = False Then

                Actualizacoes_Funcoes3.CriaNovoCursoInterpreteDancaContemporanea_DrataZa("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.065")

            End If

            If CheckVersaoBDJaExiste(1, "2012.067") = False Then

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Metodologia Projectual", 2666, VersaoWeb, 2666)
                ' Four D_AnoLectivo switches: DisponivelParaConsulta, then one PublicarNotas flag
                ' for each of 1P, 2P and 3P.
                Actualizacoes_Funcoes.CriaCampo("DisponivelParaConsulta", "D_AnoLectivo", "BIT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("PublicarNotas1P", "D_AnoLectivo", "BIT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("PublicarNotas2P", "D_AnoLectivo", "BIT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("PublicarNotas3P", "D_AnoLectivo", "BIT NULL", "SubSonicProvider")
                ' A situation key and a date for the module line are added side by side, as INT
                ' NULL and DATETIME NULL.
                Actualizacoes_Funcoes.CriaCampo("FK_SituacaoModulo", "M_LinhaMatriculaModulo", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("DataSituacaoModulo", "M_LinhaMatriculaModulo", "DATETIME NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.067")

            End If

            If CheckVersaoBDJaExiste(1, "2012.071") = False Then

                ' CriaTipoFalta takes the provider, numeric key 5, code 'P' and a label.
                Actualizacoes_Funcoes3.CriaTipoFalta("SubSonicProvider", 5, "P", "Pontualidade")


                GravaVersaoWeb(IDEscola, "2012.071")

            End If

            If CheckVersaoBDJaExiste(1, "2012.073") = False Then

                ' The table name starts with an underscore, and the flag is a literal True rather
                ' than the caller's VersaoWeb.
                Actualizacoes_Funcoes.CriaTabela("_NomeBDProfissional", "SubSonicProvider", True)

                GravaVersaoWeb(IDEscola, "2012.073")

            End If

            If CheckVersaoBDJaExiste(1, "2012.074") = False Then

                Actualizacoes_Funcoes3.AtualizaCodigosENES("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.074")

            End If

            If CheckVersaoBDJaExiste(1, "2012.077") = False Then

                ' These are the same prefix and suffixes as in the 2012.043 and 2012.045 blocks,
                ' now with mixed-case names. Whether a repeat replaces or adds a row is decided
                ' inside CriaCodigosPostais.
                Actualizacoes_Funcoes3.CriaCodigosPostais("SubSonicProvider", "4905", "026", "Aldreu")
                Actualizacoes_Funcoes3.CriaCodigosPostais("SubSonicProvider", "4905", "028", "Aldreu")
                Actualizacoes_Funcoes3.CriaCodigosPostais("SubSonicProvider", "4905", "086", "Fragoso")
                Actualizacoes_Funcoes3.CriaCodigosPostais("SubSonicProvider", "4905", "628", "SubPortela")

                GravaVersaoWeb(IDEscola, "2012.077")

            End If

            If CheckVersaoBDJaExiste(1, "2012.079") = False Then

                Actualizacoes_Funcoes2.CriaNovoOrgaoGestao("SubSonicProvider", "13", "Presidente da CAP")

                ' Raw ids 4206 to 4208 get A6 to A8 with orders 19 to 21. Then 4204 gets A9 and
                ' 4205 gets A10, with orders 22 and 23. These ids are passed without the code
                ' lookup.
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(4206, "A6", 19)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(4207, "A7", 20)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(4208, "A8", 21)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(4204, "A9", 22)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(4205, "A10", 23)

                GravaVersaoWeb(IDEscola, "2012.079")

            End If

            If CheckVersaoBDJaExiste(1, "2012.093") = False Then

                ' D_Averbamento is created before the FK_Averbamento column on M_Matricula.
                Actualizacoes_Funcoes.CriaTabela("D_Averbamento", "SubSonicProvider", True)
                Actualizacoes_Funcoes.CriaCampo("FK_Averbamento", "M_Matricula", "INT NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.093")

            End If

            If CheckVersaoBDJaExiste(1, "2012.105") = False Then

                Actualizacoes_Funcoes3.CriaNovoCursoTecnicoInstEletricas_BelteRa("SubSonicProvider")
                Actualizacoes_Funcoes3.CriaNovoCursoTecnicoEletronicaAutomaComputadores_BelteRa("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.105")

            End If

            If CheckVersaoBDJaExiste(1, "2012.106") = False Then
                ' AlteraNomeCampoNaTabela takes the table, the current column name, the new name
                ' and the provider. Here the new name is the old one with _unused appended.
                Actualizacoes_Funcoes.AlteraNomeCampoNaTabela("D_EscolasAgrupamento", "NumMinutosUmTempoLectivo", "NumMinutosUmTempoLectivo_unused", "SubSonicProviderIdentificacao")
                GravaVersaoWeb(IDEscola, "2012.106")

            End If


            If CheckVersaoBDJaExiste(1, "2012.107") = False Then

                ' Orders and hours are set on looked-up modules: 5751 gets order 2 and 25 hours,
                ' 5750 gets order 3 and 18 hours, and 5755 gets order 6 and 25 hours.
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5751), "2", 2)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5750), "3", 3)
                Actualizacoes_Funcoes2.AlteraCodigoOrdemModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5755), "6", 6)

                Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5749), 18)
                Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5751), 25)
                Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5750), 18)
                Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5752), 25)
                Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5755), 25)
                Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5756), 60)
                Actualizacoes_Funcoes2.AlteraCargaHorariaModulos(Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5757), 22)

                Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5351, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5351, 807, 16), Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5818), "Técnico de Instalações Eléctricas - ES BelteRa (A Partir de 2012/2013)", "Tecnologias Aplicadas", VersaoWeb, True)

                GravaVersaoWeb(IDEscola, "2012.107")

            End If

            If CheckVersaoBDJaExiste(1, "2012.109") = False Then

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoArtesEspetaculo("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.109")

            End If

            If CheckVersaoBDJaExiste(1, "2012.112") = False Then

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoEletrotecnia("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.112")

            End If

            If CheckVersaoBDJaExiste(1, "2012.116") = False Then

                Actualizacoes_Funcoes.EliminaModulosErradosDisciplina_InsereCorrectos("SubSonicProvider", 5337, Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5337, 121, 18), 617, "Técnico de Comércio (A Partir de 2012/2013)", "Comunicar em Francês", VersaoWeb, True)

                GravaVersaoWeb(IDEscola, "2012.116")

            End If

            If CheckVersaoBDJaExiste(1, "2012.118") = False Then
                Actualizacoes_Funcoes.CriaTabela("D_Log", "SubSonicProvider", True)
                GravaVersaoWeb(IDEscola, "2012.118")
            End If

            If CheckVersaoBDJaExiste(1, "2012.119") = False Then
                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoComunicacaoMarketing("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.119")
            End If

            If CheckVersaoBDJaExiste(1, "2012.120") = False Then
                ' Two file tables go to the image store with a literal True.
                Actualizacoes_Funcoes.CriaTabela("FicheiroAtasDTProfissional", "SubSonicProviderImagens", True)
                Actualizacoes_Funcoes.CriaTabela("FicheiroAtasDCProfissional", "SubSonicProviderImagens", True)
                GravaVersaoWeb(IDEscola, "2012.120")

            End If

            If CheckVersaoBDJaExiste(1, "2012.121") = False Then
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Sensibilização Ambiental", 0, VersaoWeb, 3243)
                Actualizacoes_Funcoes3.CriaNovoCursoTecnicoDesignGrafico_Zaltarix("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.121")
            End If

            If CheckVersaoBDJaExiste(1, "2012.131") = False Then
                'os critérios “Capacidade de trabalho em grupo” e “Capacidade de trabalho em equipa e cooperação” tinham o #DESC4DESC# e pode colocar o desc “Capacidade de trabalho em equipa e cooperação”
                Actualizacoes_Funcoes3.UpdateAvaliacaoQualitativa(5, "Capacidade de trabalho em equipa e cooperação", "SubSonicProvider")
                ' UpdateAvaliacaoQualitativa and CriaAvaliacaoQualitativa take a numeric key, a
                ' text and the provider last. Most helpers here take the provider first.
                Actualizacoes_Funcoes3.CriaAvaliacaoQualitativa(8, "Capacidade de autonomia", "SubSonicProvider")
                Actualizacoes_Funcoes3.CriaAvaliacaoQualitativa(9, "Capacidade de criatividade", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.131")
            End If

            If CheckVersaoBDJaExiste(1, "2012.134") = False Then

                ' CamposFicheiros maps a column name to an SQL type. Assigning through the indexer
                ' adds a key or replaces an existing one, so listing the same column twice would
                ' keep only the last type rather than throw.
                Dim CamposFicheiros As New System.Collections.Generic.Dictionary(Of String, String)()
                ' The primary key is passed separately as a ready-made SQL fragment, with spaces
                ' on both sides.
                Dim camposPK As String = " ID varchar(50) PRIMARY KEY "
                CamposFicheiros("Ficheiro") = "image"
                CamposFicheiros("Nome") = "varchar(200)"
                CamposFicheiros("Legenda") = "varchar(400)"
                ' CriaTabelaComPk receives the table name, the key fragment, the column map and
                ' the image provider.
                Actualizacoes_Funcoes.CriaTabelaComPk("Ficheiros", camposPK, CamposFicheiros, "SubSonicProviderImagens")


                ' A second map, for M_FicheiroRegistoDisciplinar, holds two columns: an int, and a
                ' varchar(50) sized like the Ficheiros ID.
                Dim Campos As New System.Collections.Generic.Dictionary(Of String, String)()
                Campos("Fk_RegistoDisciplinar") = "int"
                Campos("Fk_Ficheiro") = "varchar(50)"
                ' This CriaTabela overload takes the column map, the provider and a fourth text
                ' argument, here empty; no primary-key fragment is given.
                Actualizacoes_Funcoes.CriaTabela("M_FicheiroRegistoDisciplinar", Campos, "SubSonicProvider", "")
                ' ObsMedida is TEXT NULL, while the later EmailsEnviados column is requested with
                ' plain 'Text'.
                Actualizacoes_Funcoes.CriaCampo("ObsMedida", "M_RegistoDisciplinar", "TEXT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("Faltou", "M_MatriculaAlunoAssiduidadeFCT", "BIT NULL", "SubSonicProvider")

                'SUBSTITUIR: Técnico de Eletrónica, Automação e Computadores - ES BelteRa (A Partir de 2012/2013) 
                'POR: Técnico de Eletrónica, Automação e Computadores (A Partir de 2012/2013)
                Actualizacoes_Funcoes.CorrigeNomeCurso("SubSonicProvider", "Técnico de Eletrónica, Automação e Computadores - ES BelteRa (A Partir de 2012/2013)", "Técnico de Eletrónica, Automação e Computadores (A Partir de 2012/2013)")

                GravaVersaoWeb(IDEscola, "2012.134")
            End If


            If CheckVersaoBDJaExiste(1, "2012.136") = False Then

                ' A long list of spelling changes, each addressed by module number in the fourth
                ' slot. 5417 and 5418, already named in the 2011.006 block, get the new spelling
                ' here.
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Fatores e processos de aprendizagem", 0, VersaoWeb, 3967)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Planeamento de Programas e Projetos do Desporto", 0, VersaoWeb, 5417)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Execução de Programas e Projetos do Desporto", 0, VersaoWeb, 5418)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Atividade Física em Populações Especiais", 0, VersaoWeb, 5383)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Os agentes económicos e as atividades económicas", 0, VersaoWeb, 37)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Mercados de bens e serviços e de fatores produtivos", 0, VersaoWeb, 38)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Moeda e financiamento da atividade económica", 0, VersaoWeb, 39)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("O Estado e a atividade económica", 0, VersaoWeb, 40)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("A interdependência das economias atuais", 0, VersaoWeb, 41)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Crescimento, desenvolvimento e flutuações da atividade económica", 0, VersaoWeb, 42)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("A economia portuguesa na atualidade", 0, VersaoWeb, 43)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Projeto", 0, VersaoWeb, 1225)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Introdução à Programação Orientada por Objetos", 0, VersaoWeb, 1226)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Introdução à Linguagem de Programação Orientada por Objetos", 0, VersaoWeb, 1227)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Fundamentos Avançados de Programação Orientada por Objetos", 0, VersaoWeb, 1228)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Cálculo Financeiro e Atuarial", 0, VersaoWeb, 5523)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Projeto", 0, VersaoWeb, 1252)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Textos de carácter autobiográfico", 0, VersaoWeb, 1)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Textos dos media I", 0, VersaoWeb, 3)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Textos dos media II", 0, VersaoWeb, 5)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Os Jovens e o Consumo", 0, VersaoWeb, 95)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("O Mundo do Trabalho", 0, VersaoWeb, 96)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Aquisição e tratamento de imagem vetorial", 0, VersaoWeb, 2934)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Jogos Desportivos Coletivos I", 0, VersaoWeb, 113)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Jogos Desportivos Coletivos II", 0, VersaoWeb, 114)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Jogos Desportivos Coletivos III", 0, VersaoWeb, 115)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Atividades de Exploração da Natureza", 0, VersaoWeb, 121)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Atividades Físicas / Contextos e Saúde I", 0, VersaoWeb, 126)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Atividades Físicas / Contextos e Saúde II", 0, VersaoWeb, 127)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Atividades Físicas / Contextos e Saúde III", 0, VersaoWeb, 128)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Funções Polinomiais", 0, VersaoWeb, 21)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Taxa de Variação", 0, VersaoWeb, 25)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Otimização", 0, VersaoWeb, 29)

                GravaVersaoWeb(IDEscola, "2012.136")

            End If

            If CheckVersaoBDJaExiste(1, "2012.137") = False Then

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoTurismoAmbientalRural_2011("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.137")

            End If

            If CheckVersaoBDJaExiste(1, "2012.138") = False Then
                Actualizacoes_Funcoes.CriaCampo("FK_Curso", "D_CronogramaPAP", "INT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.138")
            End If

            If CheckVersaoBDJaExiste(1, "2012.139") = False Then
                Actualizacoes_Funcoes3.RemoveAnoLetivoCorrespondenciasHorariosProfessor("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.139")
            End If

            If CheckVersaoBDJaExiste(1, "2012.140") = False Then
                ' Twelve generic modules are created: position n gets code text n, the name
                ' 'Módulo n', 0 hours and the number 5826 plus n, so position 10 carries 5836.
                ' Those numbers are looked up in the 2012.152 block.
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(1, "1", "Módulo 1", 0, 5827)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(2, "2", "Módulo 2", 0, 5828)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(3, "3", "Módulo 3", 0, 5829)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(4, "4", "Módulo 4", 0, 5830)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(5, "5", "Módulo 5", 0, 5831)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(6, "6", "Módulo 6", 0, 5832)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(7, "7", "Módulo 7", 0, 5833)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(8, "8", "Módulo 8", 0, 5834)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(9, "9", "Módulo 9", 0, 5835)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(10, "10", "Módulo 10", 0, 5836)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(11, "11", "Módulo 11", 0, 5837)
                Actualizacoes_Funcoes.CriaNovoModuloCurricular(12, "12", "Módulo 12", 0, 5838)

                GravaVersaoWeb(IDEscola, "2012.140")

            End If

            If CheckVersaoBDJaExiste(1, "2012.143") = False Then
                ' This call and the one in 2012.149 pass a literal True as the third argument
                ' instead of VersaoWeb.
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Técnicas de Reportagem", 0, True, 3598)
                GravaVersaoWeb(IDEscola, "2012.143")

            End If


            If CheckVersaoBDJaExiste(1, "2012.144") = False Then
                ' ExportarFSE starts as INT NULL on M_Turma, and the 2012.247 block later sets it
                ' to BIT NULL.
                Actualizacoes_Funcoes.CriaCampo("ExportarFSE", "M_Turma", "INT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.144")

            End If

            If CheckVersaoBDJaExiste(1, "2012.145") = False Then
                Actualizacoes_Funcoes.CriaCampo("ExportarMISI", "M_Matricula", "BIT NULL", "SubSonicProvider")
                CriaIndexTabela_LinhaMatriculaFaltaData("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.145")

            End If


            If CheckVersaoBDJaExiste(1, "2012.149") = False Then
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Parcours professionnels", 0, True, 99)


                GravaVersaoWeb(IDEscola, "2012.149")

            End If


            If CheckVersaoBDJaExiste(1, "2012.151") = False Then

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Representação tridimensional", 0, VersaoWeb, 3896)

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Desenho de comunicação", 0, VersaoWeb, 3898)

                GravaVersaoWeb(IDEscola, "2012.151")

            End If


            If CheckVersaoBDJaExiste(1, "2012.152") = False Then

                ' These lookups read the 5836 to 5838 modules created in the 2012.140 block. That
                ' block sits earlier in the method, so on a database lacking both tags the
                ' creation happens first within the same call.
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2329, 10, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5836))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2329, 11, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5837))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2329, 12, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5838))

                ' Positions 8 and 9 for 2307, 2309, 2310 and, in 2012.157, 2312 use the 5191 and
                ' 5192 lookups, as the 5329 matrices did in 2012.047.
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2307, 8, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2307, 9, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192))

                Actualizacoes_Funcoes2.InsereModuloComMatriz(2309, 8, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2309, 9, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2309, 10, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5836))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2309, 11, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5837))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2309, 12, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5838))

                Actualizacoes_Funcoes2.InsereModuloComMatriz(2310, 8, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2310, 9, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192))

                GravaVersaoWeb(IDEscola, "2012.152")

            End If

            If CheckVersaoBDJaExiste(1, "2012.156") = False Then

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Engenharia da ementa", 0, VersaoWeb, 2540)

                GravaVersaoWeb(IDEscola, "2012.156")

            End If

            If CheckVersaoBDJaExiste(1, "2012.157") = False Then

                Actualizacoes_Funcoes2.InsereModuloComMatriz(2312, 8, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5191))
                Actualizacoes_Funcoes2.InsereModuloComMatriz(2312, 9, "", "", 0, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5192))


                GravaVersaoWeb(IDEscola, "2012.157")

            End If


            If CheckVersaoBDJaExiste(1, "2012.158") = False Then

                ' Three tables go to the identification store with a literal False flag.
                Actualizacoes_Funcoes.CriaTabela("D_HabProfissional", "SubSonicProviderIdentificacao", False)

                Actualizacoes_Funcoes.CriaTabela("D_HabProfissionalDisciplinas", "SubSonicProviderIdentificacao", False)

                Actualizacoes_Funcoes.CriaTabela("D_HabProfissionalModulos", "SubSonicProviderIdentificacao", False)

                GravaVersaoWeb(IDEscola, "2012.158")

            End If

            If CheckVersaoBDJaExiste(1, "2012.160") = False Then

                Actualizacoes_Funcoes3.CriaNovoCursoTecnicoJoalhariaCravador("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.160")

            End If

            If CheckVersaoBDJaExiste(1, "2012.161") = False Then

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Atendimento em museus", 0, VersaoWeb, 3661)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Acolhimento em turismo cultural", 0, VersaoWeb, 3662)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Divulgação do património regional", 0, VersaoWeb, 3663)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Sensibilização Orçamental", 0, VersaoWeb, 3243)

                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoMuseologiaGestaoPetrimonio("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.161")

            End If

            If CheckVersaoBDJaExiste(1, "2012.163") = False Then

                Actualizacoes_Funcoes2.CorrigeTextoModulo("Suportes e Tintas", 0, VersaoWeb, 3234)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Planeamento e Orçamentação", 0, VersaoWeb, 3240)
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Sensibilização Ambiental", 0, VersaoWeb, 3243)

                GravaVersaoWeb(IDEscola, "2012.163")

            End If

            If CheckVersaoBDJaExiste(1, "2012.167") = False Then

                Actualizacoes_Funcoes.CriaTabela("D_NacionalidadeFSE", "SubSonicProvider", True)

                GravaVersaoWeb(IDEscola, "2012.167")

            End If

            If CheckVersaoBDJaExiste(1, "2012.168") = False Then
                CriaIndexTabela_LinhaMatriculaModulo_Distribuicao("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.168")

            End If

            If CheckVersaoBDJaExiste(1, "2012.169") = False Then
                ' D_TipoSumario is created before the ConfigurarTipoSumario switch and the INT
                ' TipoSumario column on P_ProfessorSumario.
                Actualizacoes_Funcoes.CriaTabela("D_TipoSumario", "SubSonicProvider", True)
                Actualizacoes_Funcoes.CriaCampo("ConfigurarTipoSumario", "D_Configuracao", "BIT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("TipoSumario", "P_ProfessorSumario", "INT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.169")

            End If

            If CheckVersaoBDJaExiste(1, "2012.177") = False Then
                Actualizacoes_Funcoes.CriaCampo("DTPodeApagarFaltas", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.177")
            End If

            If CheckVersaoBDJaExiste(1, "2012.179") = False Then
                ' Modalidade and Avaliacao are set to VARCHAR(600) NULL on both
                ' M_EstatutoAlunoMedidasCorrectivas and M_EstatutoAlunoProvasRecuperacao, four
                ' calls in all.
                Actualizacoes_Funcoes.AlteraEstruturaCampo("Modalidade", "M_EstatutoAlunoMedidasCorrectivas", "VARCHAR(600) NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.AlteraEstruturaCampo("Avaliacao", "M_EstatutoAlunoMedidasCorrectivas", "VARCHAR(600) NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.AlteraEstruturaCampo("Modalidade", "M_EstatutoAlunoProvasRecuperacao", "VARCHAR(600) NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.AlteraEstruturaCampo("Avaliacao", "M_EstatutoAlunoProvasRecuperacao", "VARCHAR(600) NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.179")
            End If


            If CheckVersaoBDJaExiste(1, "2012.180") = False Then
                ' D_Professor and D_LigacaoUtilizadorProfessor go to the identification store. The
                ' agenda backfill in the 2012.263 block reads teacher names from D_Professor
                ' through that same provider.
                Actualizacoes_Funcoes.CriaTabela("D_Professor", "SubSonicProviderIdentificacao", True)
                Actualizacoes_Funcoes.CriaTabela("D_LigacaoUtilizadorProfessor", "SubSonicProviderIdentificacao", True)
                Actualizacoes_Funcoes.CriaTabela("D_EstatutoAlunoMesesBloqueados", "SubSonicProvider", True)
                Actualizacoes_Funcoes3.CriaNovoCursoTecnicoMuseologiaGestaoPatrimonio("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.180")
            End If


            If CheckVersaoBDJaExiste(1, "2012.183") = False Then
                Actualizacoes_Funcoes.CriaCampo("EntidadeEmpregadoraPai", "I_IdentAluno", "VARCHAR(255) NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("EntidadeEmpregadoraMae", "I_IdentAluno", "VARCHAR(255) NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("ProfessorPodeMudarModuloSumario", "D_Configuracao", "BIT NULL", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.183")
            End If

            If CheckVersaoBDJaExiste(1, "2012.190") = False Then
                ' The assiduity switch is a bit and its threshold is a FLOAT NULL, both on
                ' D_AnoLectivo.
                Actualizacoes_Funcoes.CriaCampo("BloquearNotasPelaAssiduidade", "D_AnoLectivo", "BIT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("ValorMinimoAssiduidadeParaNotas", "D_AnoLectivo", "FLOAT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.190")
            End If

            If CheckVersaoBDJaExiste(1, "2012.200") = False Then
                Actualizacoes_Funcoes.CriaCampo("CargaHorariaTempos", "M_DistribuicaoModulo", "FLOAT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.200")
            End If


            If CheckVersaoBDJaExiste(1, "2012.210") = False Then
                CriaIndexTabela_LinhaMatriculaOfertaTurno("SubSonicProvider")
                CriaIndexTabela_OfertaCurricularTurma("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.210")
            End If

            If CheckVersaoBDJaExiste(1, "2012.216") = False Then
                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoElectronicaTelecomunicacoes("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.216")
            End If


            If CheckVersaoBDJaExiste(1, "2012.218") = False Then
                ' The identification connection string is read once and handed to both
                ' AtualizaIban and AtualizaSwift below.
                Dim Connection As String = SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString
                ' IBAN is created only when absent, checked with the lower-case table name
                ' i_identaluno. The column type text is varchar(50) without NULL.
                If Actualizacoes_Funcoes.VerificaExisteCampoTabela("i_identaluno", "IBAN", "SubSonicProviderIdentificacao") = False Then
                    Actualizacoes_Funcoes.CriaCampo("IBAN", "i_identaluno", "varchar(50)", "SubSonicProviderIdentificacao")
                End If
                ' AtualizaIban runs whenever the block runs. If it throws after the column was
                ' created, the tag stays unrecorded and the backfill is tried again on the next run.
                Actualizacoes_Funcoes3.AtualizaIban(Connection)
                ' The same guarded pattern applies to SWIFT_BIC, after the IBAN backfill has run.
                If Actualizacoes_Funcoes.VerificaExisteCampoTabela("i_identaluno", "SWIFT_BIC", "SubSonicProviderIdentificacao") = False Then
                    Actualizacoes_Funcoes.CriaCampo("SWIFT_BIC", "i_identaluno", "varchar(50)", "SubSonicProviderIdentificacao")
                End If
                ' This follows the IBAN rule: the SWIFT_BIC backfill is retried while the tag is
                ' unrecorded.
                Actualizacoes_Funcoes3.AtualizaSwift(Connection)
                ' The tag is recorded after both column checks and both backfills.
                GravaVersaoWeb(IDEscola, "2012.218")
            End If

            If CheckVersaoBDJaExiste(1, "2012.219") = False Then
                ' RetiraConstraints takes the table, the constraint name and the provider. Three
                ' named constraints are removed, one per table.
                Actualizacoes_Funcoes.RetiraConstraints("M_LinhaMatriculaRegistoAvaliacao", "FK_M_LinhaMatriculaRegistoAvaliacao_P_Professor", "SubSonicProvider")
                Actualizacoes_Funcoes.RetiraConstraints("M_MatriculaComportamentoAluno", "FK_M_MatriculaComportamentoAluno_P_Professor", "SubSonicProvider")
                Actualizacoes_Funcoes.RetiraConstraints("M_ProfessorTurno", "FK_M_ProfessorTurno_P_Professor", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.219")
            End If

            If CheckVersaoBDJaExiste(1, "2012.224") = False Then
                ' Extra is VARCHAR(8000), with no NULL keyword in the type text.
                Actualizacoes_Funcoes.CriaCampo("Extra", "M_Matricula", "VARCHAR(8000)", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.224")
            End If

            If CheckVersaoBDJaExiste(1, "2012.226") = False Then
                ' This call uses 0 as the id and 48002 as the third number, the reverse of the
                ' earlier 671 call.
                Actualizacoes_Funcoes2.CorrigeNomeDisciplina("Tecnologias da Informação e Comunicação", 0, 48002)
                GravaVersaoWeb(IDEscola, "2012.226")
            End If

            If CheckVersaoBDJaExiste(1, "2012.232") = False Then
                Actualizacoes_Funcoes2.CorrigeTextoModulo("O Mundo do Trabalho", 96, VersaoWeb, 96)
                GravaVersaoWeb(IDEscola, "2012.232")
            End If

            If CheckVersaoBDJaExiste(1, "2012.235") = False Then
                Actualizacoes_Funcoes.CriaCampo("ExportarParaFSE", "M_Matricula", "BIT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.235")
            End If

            If CheckVersaoBDJaExiste(1, "2012.239") = False Then
                ' This is the same looked-up form as in 2011.012, with course 5196 instead of
                ' 5228; 2012.245 repeats it for 5195.
                Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5196, 316, 14), True)
                Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoDesenhoConstrMecanicas("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.239")
            End If

            If CheckVersaoBDJaExiste(1, "2012.245") = False Then
                Actualizacoes_Funcoes2.VerificaModulosFQCursoTCC(Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina("SubSonicProvider", 5195, 316, 14), True)
                GravaVersaoWeb(IDEscola, "2012.245")
            End If


            If CheckVersaoBDJaExiste(1, "2012.247") = False Then
                ' A database that ran 2012.144 holds ExportarFSE as INT NULL, and this block
                ' changes it to BIT NULL. On a database with neither tag, both blocks run in one
                ' call: first the create, then the change.
                Actualizacoes_Funcoes.AlteraEstruturaCampo("ExportarFSE", "M_Turma", "BIT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.247")
            End If

            If CheckVersaoBDJaExiste(1, "2012.249") = False Then
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorDirectorCurso_Deleted", "M_Turma", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorDirectorTurma_Deleted", "M_Turma", "INT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.249")
            End If

            If CheckVersaoBDJaExiste(1, "2012.251") = False Then
                Actualizacoes_Funcoes2.CriaNovoOrgaoGestao("SubSonicProvider", "14", "Subdiretor(a)")
                GravaVersaoWeb(IDEscola, "2012.251")
            End If

            If CheckVersaoBDJaExiste(1, "2012.252") = False Then
                ' Para saber qual o campo que foi usado como chave de cruzamento no tipo trabalh 1
                Actualizacoes_Funcoes.CriaCampo("CodigoMISI_NEE", "M_Matricula", "INT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.252")
            End If

            If CheckVersaoBDJaExiste(1, "2012.253") = False Then
                Actualizacoes_Funcoes.CriaCampo("AlunoCEI", "M_Matricula", "BIT NULL", "SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.253")
            End If


            If CheckVersaoBDJaExiste(1, "2012.254") = False Then
                ' ID_Freguesia_Residencia_Antiga is added to I_IdentAluno before
                ' CheckNovasFreguesiasMISI and the UniaoFreguesiasMisi save run.
                Actualizacoes_Funcoes.CriaCampo("ID_Freguesia_Residencia_Antiga", "I_IdentAluno", "INT NULL", "SubSonicProviderIdentificacao")

                Actualizacoes_MISI.CheckNovasFreguesiasMISI("SubSonicProvider", "010121")

                ' Observacoes is added to D_FreguesiasMISI after CheckNovasFreguesiasMISI and
                ' before the save below.
                Actualizacoes_Funcoes.CriaCampo("Observacoes", "D_FreguesiasMISI", "varchar(255) NULL", "SubSonicProvider")

                ' UniaoFreguesiasMisi is constructed and saved at once. No member is set in
                ' between, so whatever Save writes comes from that class itself.
                Dim uf As New UniaoFreguesiasMisi
                uf.Save()

                GravaVersaoWeb(IDEscola, "2012.254")
            End If

            If CheckVersaoBDJaExiste(1, "2012.255") = False Then
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Aplicações com Amplificadores Operacionais", 1006, VersaoWeb, 1006)
                Actualizacoes_Funcoes3.CorrigeCodigoDoModulo("SubSonicProvider", 5212, "6B")
                Actualizacoes_Funcoes2.CorrigeTextoModulo("Linguagem de Programação Visual Basic", 1034, VersaoWeb, 1034)


                ' CodConcelho is added to D_AgrupamentosMISI before EscolasMisiUpdate is saved.
                Actualizacoes_Funcoes.CriaCampo("CodConcelho", "D_AgrupamentosMISI", "varchar(50) NULL", "SubSonicProvider")

                ' This is the same construct-and-save form as UniaoFreguesiasMisi above, with
                ' nothing set between construction and Save.
                Dim esu As New EscolasMisiUpdate
                esu.Save()

                ' Six text columns on D_DisciplinasMISI are requested before DisciplinasMisiUpdate
                ' is saved, so they are in place when Save runs.
                Actualizacoes_Funcoes.CriaCampo("BasVocacional", "D_DisciplinasMISI", "varchar(50)", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("Sec_Artistico_ArtesVisuaisEAudioVisuais", "D_DisciplinasMISI", "varchar(50)", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("Sec_Artistico_Musica", "D_DisciplinasMISI", "varchar(50)", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("Sec_Artistico_Danca", "D_DisciplinasMISI", "varchar(50)", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("Sec_Recorrente_ArtesVisuaisEAudioVisuais", "D_DisciplinasMISI", "varchar(50)", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("Sec_Vocacional", "D_DisciplinasMISI", "varchar(50)", "SubSonicProvider")

                Dim dmu As New DisciplinasMisiUpdate
                dmu.Save()

                GravaVersaoWeb(IDEscola, "2012.255")
            End If

            If CheckVersaoBDJaExiste(1, "2012.256") = False Then

                Actualizacoes_MISI.CheckNovasFreguesiasMISI_V256("SubSonicProvider", "180122")
                GravaVersaoWeb(IDEscola, "2012.256")

            End If


            If CheckVersaoBDJaExiste(1, "2012.261") = False Then
                Actualizacoes_Funcoes3.CriaNovoCursoTecnicoDesenhoCalcadoMarroquinaria("SubSonicProvider")
                GravaVersaoWeb(IDEscola, "2012.261")
            End If

            If CheckVersaoBDJaExiste(1, "2012.262") = False Then
                ' Six location keys go on I_IdentAluno, three without and three with the
                ' Residencia suffix, all INT NULL.
                Actualizacoes_Funcoes.CriaCampo("FK_Provincia", "I_IdentAluno", "INT NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("FK_Municipio", "I_IdentAluno", "INT NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("FK_Comuna", "I_IdentAluno", "INT NULL", "SubSonicProviderIdentificacao")

                Actualizacoes_Funcoes.CriaCampo("FK_ProvinciaResidencia", "I_IdentAluno", "INT NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("FK_MunicipioResidencia", "I_IdentAluno", "INT NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("FK_ComunaResidencia", "I_IdentAluno", "INT NULL", "SubSonicProviderIdentificacao")

                ' The text columns here are VARCHAR(1000) or VARCHAR(250), with no NULL keyword.
                Actualizacoes_Funcoes.CriaCampo("NomeAbreviado", "I_IdentAluno", "VARCHAR(1000)", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("NumIDAngola", "I_IdentAluno", "VARCHAR(250)", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("Residencia2", "I_IdentAluno", "VARCHAR(250)", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("NumIDAngolaPai", "I_IdentAluno", "VARCHAR(250)", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("NumIDAngolaMae", "I_IdentAluno", "VARCHAR(250)", "SubSonicProviderIdentificacao")

                ' Six audit columns for created, modified and deleted, each pair being a DATETIME
                ' NULL plus a VARCHAR(255) NULL author.
                Actualizacoes_Funcoes.CriaCampo("CreatedOn", "I_IdentAluno", "DATETIME NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("CreatedBy", "I_IdentAluno", "VARCHAR(255) NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("ModifiedOn", "I_IdentAluno", "DATETIME NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("ModifiedBy", "I_IdentAluno", "VARCHAR(255) NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("DeletedOn", "I_IdentAluno", "DATETIME NULL", "SubSonicProviderIdentificacao")
                Actualizacoes_Funcoes.CriaCampo("DeletedBy", "I_IdentAluno", "VARCHAR(255) NULL", "SubSonicProviderIdentificacao")
                ' Observ is set to VARCHAR(8000), the last step before the tag.
                Actualizacoes_Funcoes.AlteraEstruturaCampo("Observ", "I_IdentAluno", "VARCHAR(8000)", "SubSonicProviderIdentificacao")

                GravaVersaoWeb(IDEscola, "2012.262")
            End If


            If CheckVersaoBDJaExiste(1, "2012.263") = False Then

                ' Descricao, HoraInicio and HoraTermo are added to P_ProfessorAgenda first. The
                ' SQL that follows writes into all three, so these requests have to stay ahead of
                ' it.
                Actualizacoes_Funcoes.CriaCampo("Descricao", "P_ProfessorAgenda", "varchar(255)", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("HoraInicio", "P_ProfessorAgenda", "varchar(50)", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("HoraTermo", "P_ProfessorAgenda", "varchar(50)", "SubSonicProvider")

                ' Copies HoraInicio and HoraTermo from D_AnoLectivoTempoLectivo into each agenda
                ' row whose fk_AnoLectivoTempoLectivo matches pk_AnoLectivoTempoLectivo. Because
                ' this is an INNER JOIN update, rows without a match keep their times. If the
                ' block reruns after a failure, the copy runs again and writes the same source
                ' values.
                MilaLia.Core.SQL.X(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                "UPDATE P_ProfessorAgenda " & _
                "SET HoraInicio = atl.HoraInicio ," & _
                " HoraTermo = atl.HoraTermo  " & _
                "from P_ProfessorAgenda   " & _
                "INNER JOIN D_AnoLectivoTempoLectivo atl  ON pk_AnoLectivoTempoLectivo  = fk_AnoLectivoTempoLectivo ")

                ' Four audit columns on P_ProfessorAgenda, with VARCHAR(50) author fields.
                Actualizacoes_Funcoes.CriaCampo("CreatedOn", "P_ProfessorAgenda", "DATETIME NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("CreatedBy", "P_ProfessorAgenda", "VARCHAR(50) NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("ModifiedOn", "P_ProfessorAgenda", "DATETIME NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("ModifiedBy", "P_ProfessorAgenda", "VARCHAR(50) NULL", "SubSonicProvider")
                ' Fills CreatedOn with the server's GETDATE() only where it is still NULL. When
                ' the column has just been added, every existing agenda row gets this run's time,
                ' and rows that already have a value are left alone.
                MilaLia.Core.SQL.X(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, "UPDATE P_ProfessorAgenda SET CreatedOn = GETDATE()  where CreatedOn is null ")

                ' The rows to describe are those with a NULL Descricao. When the column has just
                ' been added and holds no values, that is every existing agenda row. A rerun after
                ' a failure picks up only the rows the loop below had not reached.
                Dim dtMatriculas As System.Data.DataTable = MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
    "SELECT PK_ProfessorAgenda " & _
                ",FK_Turma " & _
                ",FK_Professor " & _
                ",FK_Disciplina " & _
    " FROM P_ProfessorAgenda" & _
    " WHERE Descricao IS null ")

                ' With no such rows the lookups are skipped. This also keeps the IN lists below
                ' from being built from nothing, which would give 'IN ()' and invalid SQL.
                If dtMatriculas.Rows.Count > 0 Then


                    ' Fetches only the disciplines referenced by those rows: the values
                    ' DataTables.Distinct returns for FK_Disciplina are joined with commas into
                    ' the IN list. If it returns 12 and 30, the clause reads IN (12,30).
                    Dim dtDisciplinas As System.Data.DataTable = MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
"SELECT PK_Disciplina " & _
            "     ,NomeExtenso " & _
" FROM C_Disciplina" & _
" WHERE PK_Disciplina IN (" & String.Join(",", MilaLia.Core.Extensions.Data.DataTables.Distinct(dtMatriculas, "FK_Disciplina")) & ")")

                    ' Maps each discipline key to its NomeExtenso, so every agenda row can be
                    ' described without another query.
                    Dim Dict_Disciplinas = New Dictionary(Of Integer, String)

                    For Each Dr As System.Data.DataRow In dtDisciplinas.Rows
                        ' DataRows.Try reads the key column with 0 as its fallback argument.
                        ' Assigning by indexer means a repeated key would overwrite the earlier
                        ' name.
                        Dict_Disciplinas(MilaLia.Core.Extensions.Data.DataRows.Try(Dr, "PK_Disciplina", 0)) = MilaLia.Core.Extensions.Data.DataRows.Try(Dr, "NomeExtenso")
                    Next

                    ' Teacher names come from D_Professor through the identification provider, a
                    ' different connection from the agenda rows. The names are therefore gathered
                    ' into a dictionary here instead of being joined in SQL.
                    Dim dtProfessores As System.Data.DataTable = MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString,
"SELECT PK_Professor" & _
            " ,Nome" & _
" FROM D_Professor" & _
" WHERE PK_Professor in(" & String.Join(",", MilaLia.Core.Extensions.Data.DataTables.Distinct(dtMatriculas, "FK_Professor")) & ")")

                    Dim Dict_Professor = New Dictionary(Of Integer, String)

                    For Each DrProfessor As System.Data.DataRow In dtProfessores.Rows
                        ' Same fill pattern as the discipline map: the key comes from PK_Professor
                        ' with 0 as fallback, and the value from Nome.
                        Dict_Professor(MilaLia.Core.Extensions.Data.DataRows.Try(DrProfessor, "PK_Professor", 0)) = MilaLia.Core.Extensions.Data.DataRows.Try(DrProfessor, "Nome")
                    Next

                    ' One pass over the agenda rows, building and writing one description per row.
                    For Each Dr As System.Data.DataRow In dtMatriculas.Rows
                        ' Both foreign keys are read into String variables, although the
                        ' dictionaries are keyed by Integer.
                        Dim FkDisciplina As String = MilaLia.Core.Extensions.Data.DataRows.Try(Dr, "FK_Disciplina")
                        Dim FK_Professor As String = MilaLia.Core.Extensions.Data.DataRows.Try(Dr, "FK_Professor")

                        ' Dictionary has no Try member of its own, so these are extension calls,
                        ' with '' passed as the fallback argument. The String key is turned into
                        ' an Integer by Visual Basic's implicit conversion.
                        Dim nome As String = Dict_Professor.Try(FK_Professor, "")
                        Dim NomeDisc As String = Dict_Disciplinas.Try(FkDisciplina, "")

                        Dim Fk_ProfessorAgenda As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Dr, "PK_ProfessorAgenda", 0)
                        ' The description is 'Teste de ', the discipline name, a comma and the
                        ' teacher name. If both lookups fall back to '', it comes out as 'Teste de
                        ' , '. That is still not NULL, so the row is not picked up again on a
                        ' rerun.
                        Dim Descricao As String = "Teste de " & NomeDisc & ", " & nome

                        ' Each row gets its own UPDATE, built as text. Single quotes are removed
                        ' from the description before it goes between quotes, so a word such as
                        ' l'Art is written as lArt rather than ending the literal early.
                        MilaLia.Core.SQL.X(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                                         " update P_ProfessorAgenda set Descricao = '" & Replace(Descricao, "'", "") & "' where PK_ProfessorAgenda = " & Fk_ProfessorAgenda)

                    Next
                End If


                ' The tag is written only after every row's UPDATE has gone through.
                GravaVersaoWeb(IDEscola, "2012.263")
            End If

            If CheckVersaoBDJaExiste(1, "2012.265") = False Then
                ' A long list of *_Deleted INT NULL columns, one per table and teacher reference.
                ' The two on M_Turma were already requested in the 2012.249 block.
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorApoio_Deleted", "A_FichaAlunoApoio", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "A_SumarioApoioApagado", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "A_SumarioApoioIndividual", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "D_CalendarioEpocaRecuperacao", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Presidente_Deleted", "M_ActasDireccaoCurso", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Secretario_Deleted", "M_ActasDireccaoCurso", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Presidente_Deleted", "M_EquipaPedagogicaActas", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Secretario_Deleted", "M_EquipaPedagogicaActas", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "M_LinhaMatriculaRegistoAvaliacao", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorOrientador_Deleted", "M_MatriculaAlunoFCT", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorOrientador_Deleted", "M_MatriculaAlunoPAP", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "M_MatriculaComportamentoAluno", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "M_ProfessorTurno", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorSubstitui_Deleted", "M_ProfessorTurno", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorDirectorCurso_Deleted", "M_Turma", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorDirectorTurma_Deleted", "M_Turma", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "P_ProfessorAgenda", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "P_ProfessorCargaHoraria", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "P_ProfessorSinteses", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorSintese_Deleted", "P_ProfessorSintesesFaltas", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "P_ProfessorSumario", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "P_ProfessorSumarioApagado", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "P_ProfessorSumarioLog", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_ProfessorInicial_Deleted", "P_ProfessorSumarioLog", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("FK_Professor_Deleted", "P_SumarioDTurmaDCurso", "INT NULL", "SubSonicProvider")


                ' FK_TipoSumario is added before CriaRegistoTipoSumario creates key 3, with a
                ' label that names this same tag.
                Actualizacoes_Funcoes.CriaCampo("FK_TipoSumario", "M_SumarioOrientadorAluno", "INT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes3.CriaRegistoTipoSumario(3, "Contexto Empresarial", "Actualização 2012.265", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.265")
            End If

            If CheckVersaoBDJaExiste(1, "2012.266") = False Then
                ' The type texts 'bit' and 'Text' are passed without NULL and in lower or mixed
                ' case.
                Actualizacoes_Funcoes.CriaCampo("DisponivelParaConsulta", "M_MatriculaComportamentoAluno", "bit", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("EmailsEnviados", "M_MatriculaComportamentoAluno", "Text", "SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.266")
            End If

            If CheckVersaoBDJaExiste(1, "2012.267") = False Then
                Actualizacoes_Funcoes.AlteraEstruturaCampo("Comportamento", "M_MatriculaComportamentoAluno", "VARCHAR(5000) NULL", "SubSonicProvider")

                ' The audit columns on M_MatriculaComportamentoAluno use VARCHAR(100) for the
                ' author fields, wider than the 50 on P_ProfessorAgenda and narrower than the 255
                ' on I_IdentAluno.
                Actualizacoes_Funcoes.CriaCampo("CreatedOn", "M_MatriculaComportamentoAluno", "DATETIME NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("CreatedBy", "M_MatriculaComportamentoAluno", "VARCHAR(100) NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("ModifiedOn", "M_MatriculaComportamentoAluno", "DATETIME NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("ModifiedBy", "M_MatriculaComportamentoAluno", "VARCHAR(100) NULL", "SubSonicProvider")

                ' Three FLOAT NULL result columns on M_Habilitacao are added before
                ' CalculaMediasHabilitacoesSemEducacaoFisica runs, so they are in place when the
                ' calculation starts.
                Actualizacoes_Funcoes.CriaCampo("MCD_DecLei139", "M_Habilitacao", "FLOAT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("MediaCurso_DecLei139", "M_Habilitacao", "FLOAT NULL", "SubSonicProvider")
                Actualizacoes_Funcoes.CriaCampo("MediaAcessoES_DecLei139", "M_Habilitacao", "FLOAT NULL", "SubSonicProvider")

                Actualizacoes_Funcoes3.CalculaMediasHabilitacoesSemEducacaoFisica("SubSonicProvider")

                GravaVersaoWeb(IDEscola, "2012.267")
            End If

            If CheckVersaoBDJaExiste(1, "2012.270") = False Then
                ' Adds code 'F' with its label, in the same two-argument form used for 'NF' in the
                ' unconditional section.
                Actualizacoes_Funcoes2.InsereSituacaoMatricula("F", "Falecido")
                GravaVersaoWeb(IDEscola, "2012.270")
            End If

            ' After the numbered blocks, the program's own version text is recorded as a tag too.
            ' If VersaoPrograma equals a tag already written, for instance '2012.270', the check
            ' finds it and nothing more is written.
            If CheckVersaoBDJaExiste(1, VersaoPrograma) = False Then
                GravaVersaoWeb(IDEscola, VersaoPrograma)
            End If

        Catch ex As Exception
            ' Failure handling depends on VersaoWeb. The web path writes the message and stack
            ' trace to the log under 'Actualização Geral'; the desktop path shows a modal message
            ' box with the message alone. The exception is not rethrown in either case, so the
            ' caller carries on as if the run had ended normally.
            If VersaoWeb = True Then
                EscreveLogErro("Actualização Geral", ex.Message & vbNewLine & ex.StackTrace.ToString)
            Else
                MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            End If
        End Try

    End Sub

End Class
End Namespace
