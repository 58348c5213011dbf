Imports MilaLia.Core

Partial Public Class Actualizacoes_Funcoes

#Region "19-05-2016 - Adicionar módulos em falta às matrizes do curso Auxiliar de Restauração de Cozinha e Pastelaria (5204)"

    '''' <summary>
    '''' 19/05/2016
    '''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoRestauracaoCozinhaPastelaria()
        'Código interno do módulo | Nome do módulo | BD_Código do piloto ao qual está associada a turma:                                                    | TIPO
        '5010                     | Posto de Trabalho - OAT / STC                                                        | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 5
        '5011                     | Técnicas Básicas de Base e Confecção na Cozinha                                      | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 4
        '5012                     | Pastelaria , padaria e outras massas                                                 | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 4
        '5013                     | Pastelaria , padaria e outras massas                                                 | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 4
        '5014                     | Técnicas de manutenção de primeiro nível                                             | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 4
        '5015                     | Legislação sectorial Aplicada à restauração                                          | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 4
        '5016                     | Higiene e manipulação de alimentos                                                   | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 4
        '5017                     | Técnicas Básicas de Organização de Pequenos Almoços Quentes, Buffets e Catering      | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 4
        '5018                     | Técnicas de melhoria contínua                                                        | 1670 (Cozinha - Modificação - Piloto cozinha 2011.1V_0925) | 4
        '
        '5001                     | Técnicas de segurança para Armazenagem e Recepção de Produtos Usados na Restauração | 1669 (Cozinha - Novo                                      ) | 5
        '5002                     | Terminologia técnica em Restauração                                                  | 1669 (Cozinha - Novo                                      ) | 4
        '5003                     | Higiene e Segurança Ambiental aplicadas à Restauração                                | 1669 (Cozinha - Novo                                      ) | 4
        '5004                     | Inglês aplicado                                                                      | 1669 (Cozinha - Novo                                      ) | 4
        '5005                     | Técnicas de Vendas                                                                   | 1669 (Cozinha - Novo                                      ) | 4
        '5006                     | Psicologia Aplicada                                                                  | 1669 (Cozinha - Novo                                      ) | 4
        '5007                     | Capacidades Empreendedoras                                                           | 1669 (Cozinha - Novo                                      ) | 4
        '5008                     | Relações Humanas                                                                     | 1669 (Cozinha - Novo                                      ) | 4
        '5009                     | Actividade Prática Simulada                                                          | 1669 (Cozinha - Novo                                      ) | 4
        'Não foram inseridos, para já, os módulos respeitantes à FTC

        'Novo
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' Position n in this matrix takes internal code 5009 + n, so position 2 gets 5011 and
        ' position 9 gets 5018. This is the pairing the table above gives for 1670. Only position
        ' 1 gets 27 in the fifth argument; positions 2 to 9 get 24, for 27 + 8 × 24 = 219.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        ' Nothing in this routine checks whether a module is already in the matrix before
        ' inserting it. What a second run does depends entirely on how InsereModuloComMatriz
        ' treats a row that already exists.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1670, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        'Modificação
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Matrix 1669 takes codes 5001 to 5009, position n with code 5000 + n, as the table pairs
        ' them. It uses the same 27-then-24 values, 219 in all. The sixth argument is 1 on every
        ' row, whatever the TIPO column shows.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' The lookup gets only the internal code, with no course or matrix. Which module a code
        ' resolves to is therefore not decided here, even though the tables give the same code
        ' different names in different courses.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1669, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

#End Region

#Region "19-05-2016 - Adicionar módulos em falta às matrizes do curso Técnico Turismo Ambiental e Rural (5216)"

    '''' <summary>
    '''' 19/05/2016
    '''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoTurismoAmbientalRural()
        'Código interno do módulo | Nome do módulo                                   | BD_Código do piloto ao qual está associada a turma:                        | TIPO
        '5010                     | Posto de Trabalho - OAT / STC                       | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 5
        '5011                     | Enquadramento da Actividade Turística               | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 4
        '5012                     | Conhecimento Técnico em Turismo                     | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 4
        '5013                     | Planeamento, Sinalética e Marketing dos Destinos    | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 4
        '5014                     | Fiscalidade aplicada ao Turismo                     | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 4
        '5015                     | Legislação/Segurança em Turismo                     | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 4
        '5016                     | Inglês                                              | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 4
        '5017                     | Turismo Rural e Ambiental                           | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 4
        '5018                     | Certificação da Qualidade                           | 1774 (Turismo - Modificação - Piloto novo módulo 2012.2V_1084) - 1.092 aulas | 4
        '
        '5001                     | Técnicas de Informação/comunicação/divulgação      | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 5
        '5002                     | Planeamento, Sinalética e Marketing dos Destinos€   | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 4
        '5003                     | Fiscalidade aplicada ao Turismo                     | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 4
        '5004                     | Legislação/Segurança em Turismo                     | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 4
        '5005                     | Inglês                                              | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 4
        '5006                     | Turismo Rural e Ambiental                           | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 4
        '5007                     | Qualidade em Turismo                                | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 4
        '5008                     | Técnicas de Organização e Promoção Turística        | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 4
        '5009                     | Orientação Vocacional                               | 1773 (Turismo - Modificação - 2011.2V_0912)                               | 2

        'Novo
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' Matrix 1774 follows the same rule: position n takes code 5009 + n, with 27 at position 1
        ' and 24 after it.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1774, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        'Modificação
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Matrix 1773 takes codes 5001 to 5009, position n with code 5000 + n. The table gives
        ' 5009 a TIPO of 2, yet its call uses the same 24 and 1 as the rows above it.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1773, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))

        'Módulos de preenchimento obrigatório:
        'Nome do módulo | Código interno do módulo | Tempo de formação
        'Contabilidade      | 15 | 25 horas
        'Gestão e Análise Financeira | 16 | 25 horas
        'Instrumentos para a Criação de Projectos e Empresas Turísticas | 17 | 25 horas
        'Normas de Segurança no Turismo | 9 | 25 horas
        'Potencialidades da Região para a Animação | 10 | 25 horas
        'Planeamento e Organização de Projectos de Animação | 11 | 25 horas
        'Dinamização e Condução de Actividades de Animação em Contexto Turístico | 12 | 25 horas
        CriaNovoModuloCurricular(15, "15", "Contabilidade", 27, 5102)
        ' This insert must stay after the CriaNovoModuloCurricular call above it. The lookup
        ' resolves 5102, the code that call has just given the new module, so running it first
        ' would look for a module that does not yet exist.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1507, 15, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5102))
        ' For every new module, the first argument and its string form equal the matrix position
        ' used in the insert that follows (16 and "16" here, position 16 in 1507). Change all
        ' three together.
        CriaNovoModuloCurricular(16, "16", "Gestão e Análise Financeira", 21, 5103)
        ' The value passed when the module is created (21) is the same one passed to the matrix
        ' insert. Keep both in step when changing either.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1507, 16, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5103))
        ' Codes 5102 to 5108 are used one per new module, in order. The lookup on the next line
        ' finds the module by this code alone, so the code has to point to the module just
        ' created.
        CriaNovoModuloCurricular(17, "17", "Instrumentos para a Criação de Projectos e Empresas Turísticas", 27, 5104)
        ' Matrix 1507 ends up with positions 15 to 17 at 27 + 21 + 27 = 75.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1507, 17, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5104))
        ' The new modules from here on go to matrix 1508 instead of 1507, at positions 9 to 12.
        CriaNovoModuloCurricular(9, "9", "Normas de Segurança no Turismo", 18, 5105)
        ' Same order rule as above: the module with code 5105 has to be created on the previous
        ' line before this lookup runs.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1508, 9, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5105))
        CriaNovoModuloCurricular(10, "10", "Potencialidades da Região para a Animação", 21, 5106)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1508, 10, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5106))
        CriaNovoModuloCurricular(11, "11", "Planeamento e Organização de Projectos de Animação", 21, 5107)
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1508, 11, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5107))
        CriaNovoModuloCurricular(12, "12", "Dinamização e Condução de Actividades de Animação em Contexto Turístico", 31, 5108)
        ' Matrix 1508 ends up with positions 9 to 12 at 18 + 21 + 21 + 31 = 91.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1508, 12, "", "", 31, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5108))
    End Sub

    ''' <summary>
    ''' Unlike the other routines here, this one does not use a fixed matrix ID. It finds the matrix
    ''' at run time through NomeProvider, so the target matrix depends on the data that provider
    ''' reaches.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoTurismoAmbientalRural_2011(NomeProvider As String)
        ' The returned ID is used as is for all three inserts below, with no check. If this lookup
        ' finds no matrix, the inserts still run with whatever value comes back.
        Dim IDMatriz As Integer = Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5336, 345, 13)

        ' In this routine the sixth argument equals the position (1, 4, 12) instead of the fixed 1
        ' used everywhere else. Every row gets 33 in the fifth argument.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 33, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5622))
        ' Only positions 1, 4 and 12 are inserted, with codes 5622, 5623 and 5624 in that order.
        ' Positions 2, 3 and 5 to 11 are left as they are.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 33, 4, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5623))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 12, "", "", 33, 12, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5624))
    End Sub

#End Region

#Region "10-08-2016 - Adicionar módulos em falta às matrizes do curso Técnico(a) de Manutenção Industrial: Mecatrónica Automóvel (5217)"

    '''' <summary>
    '''' 10/08/2016
    '''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoManutencaoIndustrialMecatronicaAutomovel()
        'Código interno do módulo | Nome do módulo                                          | BD_Código do piloto ao qual está associada a turma:                                 | TIPO
        '5010                     | Posto de Trabalho - OAT / STC                         | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 5
        '5011                     | Circuitos Hidráulicos e Pneumáticos                   | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 4
        '5012                     | Diagnóstico e Intervenções em Sistemas Automatizados  | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 4
        '5013                     | Diagnóstico e Intervenções em Instalações Eléctricas  | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 4
        '5014                     | Diagnóstico e Intervenções em Sistemas Electrónicos   | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 4
        '5015                     | Normas de Segurança na Indústria e no Trabalho        | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 4
        '5016                     | Inglês Técnico                                        | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 4
        '5017                     | Informática                                           | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 4
        '5018                     | Comunicação e Relações Interpessoais no trabalho      | 1473 (Manutenção Industrial - Modificação - Novo 2014.1V_1319) - 1.092 aulas | 4
        '
        '5001                     | Técnicas de Segurança de Intervenções em Oficinas     | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 5
        '5002                     | Circuitos Hidráulicos e Pneumáticos                   | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 4
        '5003                     | Diagnóstico e Intervenções em Sistemas Automatizados  | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 4
        '5004                     | Diagnóstico e Intervenções em Instalações Eléctricas  | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 4
        '5005                     | Diagnóstico e Intervenções em Sistemas Electrónicos   | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 4
        '5006                     | Inglês Técnico                                        | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 4
        '5007                     | Informática                                           | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 4
        '5008                     | Comunicação e Relações Interpessoais no trabalho      | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 4
        '5009                     | Orientação Vocacional                                 | 1472 (Manutenção Industrial - Modificação - 2011.1V_0921) -1.092 aulas      | 2

        'Novo
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' Matrix 1473 takes codes 5010 to 5018, position n with code 5009 + n. Position 1 gets 27
        ' and the rest get 24, for 219 in all.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1473, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        'Modificação
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Matrix 1472 takes codes 5001 to 5009, position n with code 5000 + n, also 219 in all.
        ' Position 9 (Orientação Vocacional, TIPO 2 in the table) gets the same 24 as the others.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1472, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

#End Region

#Region "10-08-2016 - Adicionar módulos em falta às matrizes do curso Técnico Auxiliar de Prótese Dentária (5195)"

    '''' <summary>
    '''' 10/08/2016
    '''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoAuxiliarProtesicoProteseDentaria()
        'Código interno do módulo | Nome do módulo                                             | BD_Código do piloto ao qual está associada a turma:                              | TIPO
        '5010                     | Posto de Trabalho - OAT / STC                         | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 5
        '5011                     | Segurança e Higiene na Área de Trabalho               | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 4
        '5012                     | Fabrico e preparação dos materiais moldáveis          | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 4
        '5013                     | Fabrico de modelos de estudo e trabalho               | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 4
        '5014                     | Fabrico de acrílicos, placas base, moldeiras e métodos | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 4
        '5015                     | Oclusão estática, articuladores e pinos guias         | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 4
        '5016                     | Dentes artificiais, cera para prótese                 | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 4
        '5017                     | Encerar, travar e incluir modelos                     | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 4
        '5018                     | Técnicas de melhoria contínua                         | 1161 (Auxiliar de Prótese Dentária - Modificação- Novo 2014.1V_1340) - 1.092 aulas | 4
        '
        '5001                     | Segurança e Higiene em Prótese Dentária               | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 5
        '5002                     | Fabrico e Preparação dos Materiais Moldáveis          | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 4
        '5003                     | Fabrico de Modelos de Estudo e Trabalho               | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 4
        '5004                     | Fabricar Acrílicos, Placas Base, Moldeiras e Métodos  | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 4
        '5005                     | Oclusão Estática Articuladores e Pinos Guias          | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 4
        '5006                     | Dentes Artificiais, cera para prótese                 | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 4
        '5007                     | Encerar, Travar e Incluir Modelos                     | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 4
        '5008                     | Comunicação e Relações Interpessoais no Trabalho      | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 4
        '5009                     | Orientação Vocacional                                 | 1160 (Auxiliar de Prótese Dentária - Modificação- 2012.1V_1033)                  | 2

        'Novo
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' Matrix 1161 takes codes 5010 to 5018, position n with code 5009 + n. Position 1 gets 27
        ' and positions 2 to 9 get 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1161, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        'Modificação
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Matrix 1160 takes codes 5001 to 5009, position n with code 5000 + n, with the same
        ' 27-then-24 values.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1160, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

#End Region

#Region "10-08-2016 - Adicionar módulos em falta às matrizes do curso Técnico de Apoio Psicossocial (5216)"

    '''' <summary>
    '''' 10/08/2016
    '''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoApoioPsicossocial()
        'Código interno do módulo | Nome do módulo                                    | BD_Código do piloto ao qual está associada a turma:                                        | TIPO
        '5010                     | Posto de Trabalho - OAT / STC                   | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 5
        '5011                     | Área profissional e comunicação                 | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 4
        '5012                     | Grupos de apoio psicossocial                    | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 4
        '5013                     | Ética profissional e supervisão da intervenção  | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 4
        '5014                     | Deficiência e apoio psicossocial                | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 4
        '5015                     | Saúde - prevenção, protecção e socorro          | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 4
        '5016                     | Gestão de projectos sociais                     | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 4
        '5017                     | Actividades de dinamização                      | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 4
        '5018                     | Técnicas de melhoria contínua                   | 1141 (Apoio Psicossocial - Modificação - Novo 2014.1V_1322) - 1.092 aulas  | 4
        '
        '5001                     | Área Profissional e Comunicação com equipas de trabalho                                | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 5
        '5002                     | Grupos de Apoio Psicossocial                                                           | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 4
        '5003                     | Ética Profissional e Supervisão da Intervenção                                         | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 4
        '5004                     | Deficiência e Apoio Psicossocial                                                       | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 4
        '5005                     | Saúde - prevenção, protecção e socorro                                                 | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 4
        '5006                     | Gestão de Projectos Sociais                                                            | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 4
        '5007                     | Dinamização de actividades                                                             | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 4
        '5008                     | Comunicação e Relações Interpessoais no Trabalho                                       | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 4
        '5009                     | Orientação Vocacional                                                                  | 1140 (Apoio Psicossocial - Modificação - 2011.2V_0922) - 1.092 aulas    | 2

        'Novo
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' Matrix 1141 takes codes 5010 to 5018, position n with code 5009 + n. Position 1 gets 27
        ' and positions 2 to 9 get 24.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1141, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        'Modificação
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Matrix 1140 takes codes 5001 to 5009, position n with code 5000 + n, with the same
        ' 27-then-24 values.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1140, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

#End Region

#Region "29-08-2016 - Adicionar módulos em falta às matrizes do curso Técnico em Segurança e Salvamento em Meio Aquático (5188)"

    '''' <summary>
    '''' 29/08/2016
    '''' </summary>
    '''' <remarks>Tarefa 23516</remarks>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoSegurancaSalvamentoMeioAquatico()
        'Código interno do módulo | Nome do módulo                                    | BD_Código do piloto ao qual está associada a turma:                               | TIPO
        '5010                     | Posto de Trabalho - OAT / STC                   | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 5
        '5011                     | Primeiros Socorros no Meio Aquático             | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 4
        '5012                     | Técnicas de Vigilância on e off shore           | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 4
        '5013                     | Técnicas de Salvamento em Piscinas              | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 4
        '5014                     | Técnicas de Salvamento em Rios/Barragens        | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 4
        '5015                     | Técnicas de Salvamento em Praias                | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 4
        '5016                     | Técnicas de Salvamento Marinho                  | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 4
        '5017                     | Meteorologia e Oceanografia no Salvamento       | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 4
        '5018                     | Técnicas de Melhoria Contínua                   | 1712 (Salvamento Aquático - Modificação - Novo 2014.1_biv 2014.2V_1354) - 1.260 aulas   | 4
        '
        '5001                     | Técnicas de Primeiros Socorros no Meio Marinho  | 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 5
        '5002                     | Técnicas de Vigilância "on-off shore"           | 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 4
        '5003                     | Técnicas de Salvamento em Piscinas              | 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 4
        '5004                     | Técnicas de salvamento em Rios e Barragens      | 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 4
        '5005                     | Técnicas de salvamento em praias                | 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 4
        '5006                     | Técnicas de Salvamento Marinho                  | 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 4
        '5007                     | Meteorologia e Oceanografia no Salvamento       | 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 4
        '5008                     | Comunicação e Relações Interpessoais no trabalho| 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 4
        '5009                     | Orientação Vocacional                           | 1711 (Salvamento Aquático - Modificação - Novo 2011.2V_1107) - 1.260 aulas              | 2

        'Novo
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
        ' Matrix 1712 takes codes 5010 to 5018, position n with code 5009 + n, with 27 then 24.
        ' The table speaks of 1.260 aulas for this course, but the values passed are the same as
        ' in the 1.092-aula courses above.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1712, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))

        'Modificação
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Matrix 1711 takes codes 5001 to 5009, position n with code 5000 + n, with the same
        ' 27-then-24 values.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(1711, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

#End Region

#Region "10-07-2020 - Adicionar módulos em falta às matrizes do curso 4684 - Técnico(a) de Informática - Gestão"

    '''' <summary>
    '''' 10/07/2020
    '''' </summary>
    '''' <remarks>Tarefa 38189</remarks>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoInformaticaGestao()
        'Código interno do módulo | Nome do módulo                                    | BD_Código do piloto ao qual está associada a turma:                               | Tempo de formação | TIPO
        '4337                     | Ilustração Gráfica Avançada | 426 (Tec. Informática - Modificação- Novo 2011.2V_1133) 1.092 aulas | 36 horas | 4
        '4337                     | Criação e Edição de Vídeo | 426 (Tec. Informática - Modificação- Novo 2011.2V_1133) 1.092 aulas | 36 horas | 4
        '4337                     | Gestão de Informação Médica | 426 (Tec. Informática - Modificação- Novo 2011.2V_1133) 1.092 aulas | 36 horas | 4
        '4337                     | Aplicação de Soluções Informáticas | 426 (Tec. Informática - Modificação- Novo 2011.2V_1133) 1.092 aulas | 36 horas | 4
        '4337                     | Administração de Websites | 426 (Tec. Informática - Modificação- Novo 2011.2V_1133) 1.092 aulas | 36 horas | 4
        '4337                     | Design de Aplicações Web | 426 (Tec. Informática - Modificação- Novo 2011.2V_1133) 1.092 aulas | 36 horas | 4
        '        
        '5001                     | Posto de trabalho | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 27 Horas | 5
        '5002                     | Elaboração de Requisitos de Projecto | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 24 Horas | 4
        '5003                     | Supervisão de Projectos | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 24 Horas | 4
        '5004                     | Programação Estruturada e Modular | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 24 Horas | 4
        '5005                     | Programação Orientada para Objectos | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 24 Horas | 4
        '5006                     | Programação para a Internet | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 24 Horas | 4
        '5007                     | Interfaces Utilizador | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 24 Horas | 4
        '5008                     | Segurança em Informática | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 24 Horas | 4
        '5009                     | Orientação Vocacional | 422 (Tec. Informática - Modificação- 2011.1V_0916_Finalista) Modificação | 24 Horas | 2

        'Novo
        Actualizacoes_Funcoes2.InsereModuloComMatriz(426, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4337))
        ' Position n here takes code 4336 + n, so positions 1 to 6 use 4337 to 4342. The code
        ' column in the table repeats 4337 on every row, while the calls step the code by one for
        ' each position. Each call passes 36, the 36 horas in the table, for 6 × 36 = 216.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(426, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4338))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(426, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4339))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(426, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4340))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(426, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4341))
        ' This matrix has six positions, not the nine used for the other matrices. Only 426 and
        ' 422 are touched by this routine.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(426, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4342))

        'Modificação
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Matrix 422 takes codes 5001 to 5009, position n with code 5000 + n. The fifth argument
        ' follows the table's Tempo de formação column (27 Horas at position 1, 24 Horas after
        ' it), for 219 in all.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(422, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

#End Region

#Region "10-07-2020 - Adicionar módulos em falta às matrizes do curso 4693 - Técnico(a) de Gestão de Equipamentos Informáticos"

    '''' <summary>
    '''' 10/07/2020
    '''' </summary>
    '''' <remarks>Tarefa 38189</remarks>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoGestaoEquipamentoInformatico()
        'Código interno do módulo | Nome do módulo                                    | BD_Código do piloto ao qual está associada a turma:                               | Tempo de formação | TIPO
        '5001                     | Posto de Trabalho                                  | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 27 Horas | 5
        '5002                     | Elaboração de Requisitos de Projecto               | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 24 Horas | 4
        '5003                     | Supervisão de Projectos                            | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 24 Horas | 4
        '5004                     | Programação Estruturada e Modular                  | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 24 Horas | 4
        '5005                     | Programação Orientada para Objectos                | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 24 Horas | 4
        '5006                     | Programação para a Internet                        | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 24 Horas | 4
        '5007                     | Interfaces Utilizador                              | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 24 Horas | 4
        '5008                     | Segurança em Informática                           | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 24 Horas | 4
        '5009                     | Orientação Vocacional                              | 441  (Gestão de Equipamentos Informáticos - Modificação 2011.1V_0636) | 24 Horas | 2

        'Modificação
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5001))
        ' Only matrix 441 is updated in this routine, which has no second block as the others do.
        ' Position n takes code 5000 + n. Values are 27 at position 1 and 24 at positions 2 to 9,
        ' matching the table's Tempo de formação column, for 219 in all.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5002))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5003))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5004))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5005))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5006))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5007))
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5008))
        ' Position 9 uses code 5009, which the table lists as Orientação Vocacional with TIPO 2.
        ' Like every other row, it still passes 1 as the sixth argument.
        Actualizacoes_Funcoes2.InsereModuloComMatriz(441, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5009))
    End Sub

#End Region

End Class
