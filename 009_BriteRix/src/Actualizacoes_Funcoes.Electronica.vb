Imports BriteRix.Actualizacoes_Funcoes2
Imports BriteRix.Actualizacoes_Funcoes3

Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Fills plan 1435 with the nine-module set 5010 to 5018, the same set and hours given to plan
    ''' 38 below. Orders run 1 to 9 with no gaps. The first module carries 27 hours and the rest 24,
    ''' so the plan totals 27 + 8 × 24 = 219 hours.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoManutencaoIndustrialEletromecanica20062007()
        ' Here and in the next two methods the last argument goes through
        ' DaIDModuloPeloCodigoInterno first. From the Automação e Comando method on, the same
        ' numbers are passed straight in. A block copied between the two styles changes what value
        ' reaches the last parameter, so keep each call in the form its method already uses.
        InsereModuloComMatriz(1435, 1, "", "", 27.00, 1, DaIDModuloPeloCodigoInterno(5010)) 'Manutenção de Seresv2
        ' The two empty strings and the 1 are the same in every call in this file. Only the plan,
        ' the order, the hours and the module vary.
        InsereModuloComMatriz(1435, 2, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5011)) 'Instalação mecânica
        InsereModuloComMatriz(1435, 3, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5012)) 'Higiene e segurança
        InsereModuloComMatriz(1435, 4, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5013)) 'Oficina Geral
        InsereModuloComMatriz(1435, 5, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5014)) 'Noções de máquinas
        InsereModuloComMatriz(1435, 6, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5015)) 'Manutenção de máquinas
        InsereModuloComMatriz(1435, 7, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5016)) 'Soldadura
        InsereModuloComMatriz(1435, 8, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5017)) 'Formação Integrada
        InsereModuloComMatriz(1435, 9, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5018)) 'Dinâmica de grupo e comunicação

    End Sub


    ''' <summary>
    ''' Fills two fixed plans, 38 with the set 5010 to 5018 and 37 with the set 5001 to 5009. Both
    ''' use the 27 then 24 hour pattern, 219 hours each.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoMecanicaManutencaoIndustrial()
        'Manutenção Industrial (ID:38) - Mecânica
        InsereModuloComMatriz(38, 1, "", "", 27.00, 1, DaIDModuloPeloCodigoInterno(5010)) 'Manutenção de Seresv2
        ' The 24.00 here and the 24.0 in later methods are the same Double value; only the
        ' spelling of the literal differs.
        InsereModuloComMatriz(38, 2, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5011)) 'Instalação mecânica
        InsereModuloComMatriz(38, 3, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5012)) 'Higiene e segurança
        InsereModuloComMatriz(38, 4, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5013)) 'Oficina Geral
        InsereModuloComMatriz(38, 5, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5014)) 'Noções de máquinas
        InsereModuloComMatriz(38, 6, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5015)) 'Manutenção de máquinas
        InsereModuloComMatriz(38, 7, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5016)) 'Soldadura
        InsereModuloComMatriz(38, 8, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5017)) 'Formação Integrada
        InsereModuloComMatriz(38, 9, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5018)) 'Dinâmica de grupo e comunicação

        'Manutenção Industrial (ID:37) - Eletromecânica
        InsereModuloComMatriz(37, 1, "", "", 27.00, 1, DaIDModuloPeloCodigoInterno(5001)) 'Informática Introdutória
        ' Plan 37 restarts the order at 1, so the order counts within one plan, not across the
        ' method.
        InsereModuloComMatriz(37, 2, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5002)) 'Electricidade Básica
        InsereModuloComMatriz(37, 3, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5003)) 'Desenho Técnico
        InsereModuloComMatriz(37, 4, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5004)) 'Electrotecnia
        InsereModuloComMatriz(37, 5, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5005)) 'Oficina Geral
        InsereModuloComMatriz(37, 6, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5006)) 'Instalações Eléctricas
        InsereModuloComMatriz(37, 7, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5007)) 'Manutenção de Máquinas Eléctricas
        InsereModuloComMatriz(37, 8, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5008)) 'Módulo de Direcção eletrónica
        InsereModuloComMatriz(37, 9, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5009)) 'Formação Integrada

    End Sub


    ''' <summary>
    ''' Besides plan 645 this also fills plan 641 with the 5001 to 5009 set. A change to that set
    ''' made for plans 37 or 506 does not reach 641 unless it is made here too.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoFrioClimatizacao()
        'Frio e Climatização (645)
        InsereModuloComMatriz(645, 1, "", "", 36.00, 1, DaIDModuloPeloCodigoInterno(4337)) 'Tecnologia Mecânica é variante da Tecnologia Mecânica I 
        ' In the six-module sets every module carries 36 hours, so each such plan totals 6 × 36 =
        ' 216 hours.
        InsereModuloComMatriz(645, 2, "", "", 36.00, 1, DaIDModuloPeloCodigoInterno(4338)) 'Desenho Técnico é variante da Desenho Técnico I
        InsereModuloComMatriz(645, 3, "", "", 36.00, 1, DaIDModuloPeloCodigoInterno(4339)) 'Electricidade e electrónica é variante de Física Tecnológica
        InsereModuloComMatriz(645, 4, "", "", 36.00, 1, DaIDModuloPeloCodigoInterno(4340)) 'Manutenção tem de ERESV2
        InsereModuloComMatriz(645, 5, "", "", 36.00, 1, DaIDModuloPeloCodigoInterno(4341)) 'Frio industrial é de Manutenção 
        InsereModuloComMatriz(645, 6, "", "", 36.00, 1, DaIDModuloPeloCodigoInterno(4342)) 'Estágio é Estágio

        'PERFIL Manutenção Industrial
        'Manutenção Industrial (ID:641) - Eletromecânica
        InsereModuloComMatriz(641, 1, "", "", 27.00, 1, DaIDModuloPeloCodigoInterno(5001)) 'Informática Introdutória
        InsereModuloComMatriz(641, 2, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5002)) 'Electricidade Básica
        InsereModuloComMatriz(641, 3, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5003)) 'Desenho Técnico
        InsereModuloComMatriz(641, 4, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5004)) 'Electrotecnia
        InsereModuloComMatriz(641, 5, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5005)) 'Oficina Geral
        InsereModuloComMatriz(641, 6, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5006)) 'Instalações Eléctricas
        InsereModuloComMatriz(641, 7, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5007)) 'Manutenção de Máquinas Eléctricas
        InsereModuloComMatriz(641, 8, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5008)) 'Módulo de Direcção eletrónica
        InsereModuloComMatriz(641, 9, "", "", 24.00, 1, DaIDModuloPeloCodigoInterno(5009)) 'Formação Integrada

    End Sub


    ''' <summary>
    ''' Fills four fixed plans. Plans 507 and 506 get the two nine-module sets, and plans 510 and
    ''' 511 get the six-module sets 4337 to 4348, split in two halves.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoElectronicaAutomacaoComando()

        'Automação e Comando (ID: 507)
        InsereModuloComMatriz(507, 1, "", "", 27.0, 1, 5010) 'Manutenção de Seresv2
        ' Passed as a literal, 5011 is the value InsereModuloComMatriz itself receives. The
        ' Manutenção Industrial methods above hand the same number to DaIDModuloPeloCodigoInterno
        ' instead.
        InsereModuloComMatriz(507, 2, "", "", 24.0, 1, 5011) 'Instalação mecânica
        InsereModuloComMatriz(507, 3, "", "", 24.0, 1, 5012) 'Higiene e segurança
        InsereModuloComMatriz(507, 4, "", "", 24.0, 1, 5013) 'Oficina Geral
        InsereModuloComMatriz(507, 5, "", "", 24.0, 1, 5014) 'Noções de máquinas
        InsereModuloComMatriz(507, 6, "", "", 24.0, 1, 5015) 'Manutenção de máquinas
        InsereModuloComMatriz(507, 7, "", "", 24.0, 1, 5016) 'Soldadura
        InsereModuloComMatriz(507, 8, "", "", 24.0, 1, 5017) 'Formação Integrada
        InsereModuloComMatriz(507, 9, "", "", 24.0, 1, 5018) 'Dinâmica de grupo e comunicação

        'Electrónica e Automação (ID: 506)
        InsereModuloComMatriz(506, 1, "", "", 27.0, 1, 5001) 'Informática Introdutória
        InsereModuloComMatriz(506, 2, "", "", 24.0, 1, 5002) 'Electricidade Básica
        InsereModuloComMatriz(506, 3, "", "", 24.0, 1, 5003) 'Desenho Técnico
        InsereModuloComMatriz(506, 4, "", "", 24.0, 1, 5004) 'Electrotecnia
        InsereModuloComMatriz(506, 5, "", "", 24.0, 1, 5005) 'Oficina Geral
        InsereModuloComMatriz(506, 6, "", "", 24.0, 1, 5006) 'Instalações Eléctricas
        InsereModuloComMatriz(506, 7, "", "", 24.0, 1, 5007) 'Manutenção de Máquinas Eléctricas
        InsereModuloComMatriz(506, 8, "", "", 24.0, 1, 5008) 'Módulo de Direcção eletrónica
        InsereModuloComMatriz(506, 9, "", "", 24.0, 1, 5009) 'Formação Integrada

        'Electrónica e Automação (ID: 510)
        InsereModuloComMatriz(510, 1, "", "", 36.0, 1, 4337) 'Tecnologia Mecânica é variante da Tecnologia Mecânica I 
        InsereModuloComMatriz(510, 2, "", "", 36.0, 1, 4338) 'Desenho Técnico é variante da Desenho Técnico I
        InsereModuloComMatriz(510, 3, "", "", 36.0, 1, 4339) 'Electricidade e electrónica é variante de Física Tecnológica
        InsereModuloComMatriz(510, 4, "", "", 36.0, 1, 4340) 'Manutenção tem de ERESV2
        InsereModuloComMatriz(510, 5, "", "", 36.0, 1, 4341) 'Frio industrial é de Manutenção 
        InsereModuloComMatriz(510, 6, "", "", 36.0, 1, 4342) 'Estágio é Estágio

        'Automação e Comando (ID: 511)
        InsereModuloComMatriz(511, 1, "", "", 36.0, 1, 4343) 'Eletricidade e electrónica é de Física Tecnológica
        InsereModuloComMatriz(511, 2, "", "", 36.0, 1, 4344) 'Mecânica é variante da Tecnologia Mecânica I
        InsereModuloComMatriz(511, 3, "", "", 36.0, 1, 4345) 'Materiais, Serralharia e Soldadura 
        InsereModuloComMatriz(511, 4, "", "", 36.0, 1, 4346) ' Manutenção tem de ERESV2
        InsereModuloComMatriz(511, 5, "", "", 36.0, 1, 4347) 'Robótica Industrial é Projeto
        InsereModuloComMatriz(511, 6, "", "", 36.0, 1, 4348) 'Estágio é Estágio
    End Sub


    ''' <summary>
    ''' Plan IDs are not fixed here. Each comes from DaIDMatrizPeloCursoDisciplina for course 5186
    ''' with a subject and a second number. The four pairs are 274 and 5, 17 and 4, 19 and 8, and
    ''' 275 and 9, and each pair always gets the same module set: 274 the 5010 set, 17 the 5001 set,
    ''' 19 the 4337 set and 275 the 4343 set.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoElectronicaTelecomunicacoes(ByVal NomeProvider As String)
        'Electrónica e Telecomunicações (ID: 5186) - Variante Telecomunicações Móveis (274)
        Dim IDMatriz As Integer = DaIDMatrizPeloCursoDisciplina(NomeProvider, 5186, 274, 5)
        InsereModuloComMatriz(IDMatriz, 1, "", "", 27.0, 1, 5010) 'Manutenção de Seresv2
        InsereModuloComMatriz(IDMatriz, 2, "", "", 24.0, 1, 5011) 'Instalação mecânica
        InsereModuloComMatriz(IDMatriz, 3, "", "", 24.0, 1, 5012) 'Higiene e segurança
        InsereModuloComMatriz(IDMatriz, 4, "", "", 24.0, 1, 5013) 'Oficina Geral
        InsereModuloComMatriz(IDMatriz, 5, "", "", 24.0, 1, 5014) 'Noções de máquinas
        InsereModuloComMatriz(IDMatriz, 6, "", "", 24.0, 1, 5015) 'Manutenção de máquinas
        InsereModuloComMatriz(IDMatriz, 7, "", "", 24.0, 1, 5016) 'Soldadura
        InsereModuloComMatriz(IDMatriz, 8, "", "", 24.0, 1, 5017) 'Formação Integrada
        InsereModuloComMatriz(IDMatriz, 9, "", "", 24.0, 1, 5018) 'Dinâmica de grupo e comunicação

        'Electrónica e Telecomunicações (ID: 5186) - Variante Equipamento Video e Som (17)
        IDMatriz = DaIDMatrizPeloCursoDisciplina(NomeProvider, 5186, 17, 4)
        ' IDMatriz is reassigned before each block, so every block writes into the plan found by
        ' the lookup just above it. A block moved above its lookup would write into the previous
        ' variant's plan instead.
        InsereModuloComMatriz(IDMatriz, 1, "", "", 27.0, 1, 5001) 'Informática Introdutória
        InsereModuloComMatriz(IDMatriz, 2, "", "", 24.0, 1, 5002) 'Electricidade Básica
        InsereModuloComMatriz(IDMatriz, 3, "", "", 24.0, 1, 5003) 'Desenho Técnico
        InsereModuloComMatriz(IDMatriz, 4, "", "", 24.0, 1, 5004) 'Electrotecnia
        InsereModuloComMatriz(IDMatriz, 5, "", "", 24.0, 1, 5005) 'Oficina Geral
        InsereModuloComMatriz(IDMatriz, 6, "", "", 24.0, 1, 5006) 'Instalações Eléctricas
        InsereModuloComMatriz(IDMatriz, 7, "", "", 24.0, 1, 5007) 'Manutenção de Máquinas Eléctricas
        InsereModuloComMatriz(IDMatriz, 8, "", "", 24.0, 1, 5008) 'Módulo de Direcção eletrónica
        InsereModuloComMatriz(IDMatriz, 9, "", "", 24.0, 1, 5009) 'Formação Integrada

        'Electrónica e Telecomunicações (ID: 5186) - Variante Sistemas de Domótica (19)
        IDMatriz = DaIDMatrizPeloCursoDisciplina(NomeProvider, 5186, 19, 8)
        InsereModuloComMatriz(IDMatriz, 1, "", "", 36.0, 1, 4337) 'Tecnologia Mecânica é variante da Tecnologia Mecânica I 
        InsereModuloComMatriz(IDMatriz, 2, "", "", 36.0, 1, 4338) 'Desenho Técnico é variante da Desenho Técnico I
        InsereModuloComMatriz(IDMatriz, 3, "", "", 36.0, 1, 4339) 'Electricidade e electrónica é variante de Física Tecnológica
        InsereModuloComMatriz(IDMatriz, 4, "", "", 36.0, 1, 4340) 'Manutenção tem de ERESV2
        InsereModuloComMatriz(IDMatriz, 5, "", "", 36.0, 1, 4341) 'Frio industrial é de Manutenção 
        InsereModuloComMatriz(IDMatriz, 6, "", "", 36.0, 1, 4342) 'Estágio é Estágio

        'Electrónica e Telecomunicações (ID: 5186) - Variante Sistemas Automatizados
        IDMatriz = DaIDMatrizPeloCursoDisciplina(NomeProvider, 5186, 275, 9)
        ' The lookup above uses subject 275 with 9, the same pair the last block of course 5196
        ' uses.
        InsereModuloComMatriz(IDMatriz, 1, "", "", 36.0, 1, 4343) 'Eletricidade e electrónica é de Física Tecnológica
        InsereModuloComMatriz(IDMatriz, 2, "", "", 36.0, 1, 4344) 'Mecânica é variante da Tecnologia Mecânica I
        InsereModuloComMatriz(IDMatriz, 3, "", "", 36.0, 1, 4345) 'Materiais, Serralharia e Soldadura 
        InsereModuloComMatriz(IDMatriz, 4, "", "", 36.0, 1, 4346) ' Manutenção tem de ERESV2
        InsereModuloComMatriz(IDMatriz, 5, "", "", 36.0, 1, 4347) 'Robótica Industrial é Projeto
        InsereModuloComMatriz(IDMatriz, 6, "", "", 36.0, 1, 4348) 'Estágio é Estágio
    End Sub


    ''' <summary>
    ''' Mirrors the Telecomunicações method for course 5196, with the same four subject pairs and
    ''' the same module sets in the same order. Keep the two methods in step if a pairing changes.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoDesenhoConstrMecanicas(ByVal NomeProvider As String)
        'Desenho e Construções Mecânicas (ID: 5196) - Variante Construções Mecânicas (274)
        Dim IDMatriz As Integer = DaIDMatrizPeloCursoDisciplina(NomeProvider, 5196, 274, 5)
        InsereModuloComMatriz(IDMatriz, 1, "", "", 27.0, 1, 5010) 'Manutenção de Seresv2
        InsereModuloComMatriz(IDMatriz, 2, "", "", 24.0, 1, 5011) 'Instalação mecânica
        InsereModuloComMatriz(IDMatriz, 3, "", "", 24.0, 1, 5012) 'Higiene e segurança
        InsereModuloComMatriz(IDMatriz, 4, "", "", 24.0, 1, 5013) 'Oficina Geral
        InsereModuloComMatriz(IDMatriz, 5, "", "", 24.0, 1, 5014) 'Noções de máquinas
        InsereModuloComMatriz(IDMatriz, 6, "", "", 24.0, 1, 5015) 'Manutenção de máquinas
        InsereModuloComMatriz(IDMatriz, 7, "", "", 24.0, 1, 5016) 'Soldadura
        InsereModuloComMatriz(IDMatriz, 8, "", "", 24.0, 1, 5017) 'Formação Integrada
        InsereModuloComMatriz(IDMatriz, 9, "", "", 24.0, 1, 5018) 'Dinâmica de grupo e comunicação

        'Desenho e Construções Mecânicas (ID: 5196) - Variante Desenho Mecânico (17)
        IDMatriz = DaIDMatrizPeloCursoDisciplina(NomeProvider, 5196, 17, 4)
        InsereModuloComMatriz(IDMatriz, 1, "", "", 27.0, 1, 5001) 'Informática Introdutória
        InsereModuloComMatriz(IDMatriz, 2, "", "", 24.0, 1, 5002) 'Electricidade Básica
        InsereModuloComMatriz(IDMatriz, 3, "", "", 24.0, 1, 5003) 'Desenho Técnico
        InsereModuloComMatriz(IDMatriz, 4, "", "", 24.0, 1, 5004) 'Electrotecnia
        InsereModuloComMatriz(IDMatriz, 5, "", "", 24.0, 1, 5005) 'Oficina Geral
        InsereModuloComMatriz(IDMatriz, 6, "", "", 24.0, 1, 5006) 'Instalações Eléctricas
        InsereModuloComMatriz(IDMatriz, 7, "", "", 24.0, 1, 5007) 'Manutenção de Máquinas Eléctricas
        InsereModuloComMatriz(IDMatriz, 8, "", "", 24.0, 1, 5008) 'Módulo de Direcção eletrónica
        InsereModuloComMatriz(IDMatriz, 9, "", "", 24.0, 1, 5009) 'Formação Integrada

        'Desenho e Construções Mecânicas (ID: 5196) - Variante Planeamento da Construção Mecânica (19)
        IDMatriz = DaIDMatrizPeloCursoDisciplina(NomeProvider, 5196, 19, 8)
        InsereModuloComMatriz(IDMatriz, 1, "", "", 36.0, 1, 4337) 'Tecnologia Mecânica é variante da Tecnologia Mecânica I 
        InsereModuloComMatriz(IDMatriz, 2, "", "", 36.0, 1, 4338) 'Desenho Técnico é variante da Desenho Técnico I
        InsereModuloComMatriz(IDMatriz, 3, "", "", 36.0, 1, 4339) 'Electricidade e electrónica é variante de Física Tecnológica
        InsereModuloComMatriz(IDMatriz, 4, "", "", 36.0, 1, 4340) 'Manutenção tem de ERESV2
        InsereModuloComMatriz(IDMatriz, 5, "", "", 36.0, 1, 4341) 'Frio industrial é de Manutenção 
        InsereModuloComMatriz(IDMatriz, 6, "", "", 36.0, 1, 4342) 'Estágio é Estágio

        'Desenho e Construções Mecânicas (ID: 5196) - Variante Planeamento da Construção Mecânica (19)  - Erradamente associada também à disciplina Automação Industrial
        IDMatriz = DaIDMatrizPeloCursoDisciplina(NomeProvider, 5196, 275, 9)
        ' The heading above names variant 19, but the lookup uses subject 275 with 9. This block
        ' gets the 4343 to 4348 set, as subject 275 does for course 5186.
        InsereModuloComMatriz(IDMatriz, 1, "", "", 36.0, 1, 4343) 'Eletricidade e electrónica é de Física Tecnológica
        InsereModuloComMatriz(IDMatriz, 2, "", "", 36.0, 1, 4344) 'Mecânica é variante da Tecnologia Mecânica I
        InsereModuloComMatriz(IDMatriz, 3, "", "", 36.0, 1, 4345) 'Materiais, Serralharia e Soldadura 
        InsereModuloComMatriz(IDMatriz, 4, "", "", 36.0, 1, 4346) ' Manutenção tem de ERESV2
        InsereModuloComMatriz(IDMatriz, 5, "", "", 36.0, 1, 4347) 'Robótica Industrial é Projeto
        InsereModuloComMatriz(IDMatriz, 6, "", "", 36.0, 1, 4348) 'Estágio é Estágio

    End Sub


    ''' <summary>
    ''' Fills four fixed plans, 239, 238, 242 and 243, each with one of the four module sets.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoViticulturaEnologia()

        'Viticultura e Enologia (239)
        InsereModuloComMatriz(239, 1, "", "", 27.0, 1, 5010) 'Manutenção de Seresv2
        InsereModuloComMatriz(239, 2, "", "", 24.0, 1, 5011) 'Instalação mecânica
        InsereModuloComMatriz(239, 3, "", "", 24.0, 1, 5012) 'Higiene e segurança
        InsereModuloComMatriz(239, 4, "", "", 24.0, 1, 5013) 'Oficina Geral
        InsereModuloComMatriz(239, 5, "", "", 24.0, 1, 5014) 'Noções de máquinas
        InsereModuloComMatriz(239, 6, "", "", 24.0, 1, 5015) 'Manutenção de máquinas
        InsereModuloComMatriz(239, 7, "", "", 24.0, 1, 5016) 'Soldadura
        InsereModuloComMatriz(239, 8, "", "", 24.0, 1, 5017) 'Formação Integrada
        InsereModuloComMatriz(239, 9, "", "", 24.0, 1, 5018) 'Dinâmica de grupo e comunicação

        ' Plan 238 gets the set 5001 to 5009, with orders restarting at 1. Unlike the other blocks
        ' of this method, it has no heading.
        InsereModuloComMatriz(238, 1, "", "", 27.0, 1, 5001) 'Informática Introdutória
        InsereModuloComMatriz(238, 2, "", "", 24.0, 1, 5002) 'Electricidade Básica
        InsereModuloComMatriz(238, 3, "", "", 24.0, 1, 5003) 'Desenho Técnico
        InsereModuloComMatriz(238, 4, "", "", 24.0, 1, 5004) 'Electrotecnia
        InsereModuloComMatriz(238, 5, "", "", 24.0, 1, 5005) 'Oficina Geral
        InsereModuloComMatriz(238, 6, "", "", 24.0, 1, 5006) 'Instalações Eléctricas
        InsereModuloComMatriz(238, 7, "", "", 24.0, 1, 5007) 'Manutenção de Máquinas Eléctricas
        InsereModuloComMatriz(238, 8, "", "", 24.0, 1, 5008) 'Módulo de Direcção eletrónica
        InsereModuloComMatriz(238, 9, "", "", 24.0, 1, 5009) 'Formação Integrada

        'VarianteNaoTemBOLSA
        InsereModuloComMatriz(242, 1, "", "", 36.0, 1, 4337) 'Tecnologia Mecânica é variante da Tecnologia Mecânica I 
        InsereModuloComMatriz(242, 2, "", "", 36.0, 1, 4338) 'Desenho Técnico é variante da Desenho Técnico I
        InsereModuloComMatriz(242, 3, "", "", 36.0, 1, 4339) 'Electricidade e electrónica é variante de Física Tecnológica
        InsereModuloComMatriz(242, 4, "", "", 36.0, 1, 4340) 'Manutenção tem de ERESV2
        InsereModuloComMatriz(242, 5, "", "", 36.0, 1, 4341) 'Frio industrial é de Manutenção 
        InsereModuloComMatriz(242, 6, "", "", 36.0, 1, 4342) 'Estágio é Estágio

        'VarianteNaoTemBOLSA - Erradamente associada também à disciplina Automação Industrial
        InsereModuloComMatriz(243, 1, "", "", 36.0, 1, 4343) 'Eletricidade e electrónica é de Física Tecnológica
        InsereModuloComMatriz(243, 2, "", "", 36.0, 1, 4344) 'Mecânica é variante da Tecnologia Mecânica I
        InsereModuloComMatriz(243, 3, "", "", 36.0, 1, 4345) 'Materiais, Serralharia e Soldadura 
        InsereModuloComMatriz(243, 4, "", "", 36.0, 1, 4346) ' Manutenção tem de ERESV2
        InsereModuloComMatriz(243, 5, "", "", 36.0, 1, 4347) 'Robótica Industrial é Projeto
        InsereModuloComMatriz(243, 6, "", "", 36.0, 1, 4348) 'Estágio é Estágio

    End Sub


    ''' <summary>
    ''' Fills only the two nine-module sets, into plans 1557 and 1556. Neither six-module set is
    ''' added for this course.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoCoordenacaoModa()
        'Coordenação da Moda
        InsereModuloComMatriz(1557, 1, "", "", 27.0, 1, 5010) 'Manutenção de Seresv2
        InsereModuloComMatriz(1557, 2, "", "", 24.0, 1, 5011) 'Instalação mecânica
        InsereModuloComMatriz(1557, 3, "", "", 24.0, 1, 5012) 'Higiene e segurança
        InsereModuloComMatriz(1557, 4, "", "", 24.0, 1, 5013) 'Oficina Geral
        InsereModuloComMatriz(1557, 5, "", "", 24.0, 1, 5014) 'Noções de máquinas
        InsereModuloComMatriz(1557, 6, "", "", 24.0, 1, 5015) 'Manutenção de máquinas
        InsereModuloComMatriz(1557, 7, "", "", 24.0, 1, 5016) 'Soldadura
        InsereModuloComMatriz(1557, 8, "", "", 24.0, 1, 5017) 'Formação Integrada
        InsereModuloComMatriz(1557, 9, "", "", 24.0, 1, 5018) 'Dinâmica de grupo e comunicação

        ' Plan 1556 takes the set 5001 to 5009, 219 hours in all like plan 1557 above.
        InsereModuloComMatriz(1556, 1, "", "", 27.0, 1, 5001) 'Informática Introdutória
        InsereModuloComMatriz(1556, 2, "", "", 24.0, 1, 5002) 'Electricidade Básica
        InsereModuloComMatriz(1556, 3, "", "", 24.0, 1, 5003) 'Desenho Técnico
        InsereModuloComMatriz(1556, 4, "", "", 24.0, 1, 5004) 'Electrotecnia
        InsereModuloComMatriz(1556, 5, "", "", 24.0, 1, 5005) 'Oficina Geral
        InsereModuloComMatriz(1556, 6, "", "", 24.0, 1, 5006) 'Instalações Eléctricas
        InsereModuloComMatriz(1556, 7, "", "", 24.0, 1, 5007) 'Manutenção de Máquinas Eléctricas
        InsereModuloComMatriz(1556, 8, "", "", 24.0, 1, 5008) 'Módulo de Direcção eletrónica
        InsereModuloComMatriz(1556, 9, "", "", 24.0, 1, 5009) 'Formação Integrada
    End Sub


    ''' <summary>
    ''' Fills fixed plans 526, 525, 529 and 530 with the four module sets. They come in the same
    ''' order the Automação e Comando method uses for plans 507, 506, 510 and 511.
    ''' </summary>
    Public Shared Sub VerificaModulosFaltamCursoTecnicoElectronicaAutomacaoComputadores()
        'Electrónica e Automação de Computadores (ID: 526)
        InsereModuloComMatriz(526, 1, "", "", 27.0, 1, 5010) 'Manutenção de Seresv2
        InsereModuloComMatriz(526, 2, "", "", 24.0, 1, 5011) 'Instalação mecânica
        InsereModuloComMatriz(526, 3, "", "", 24.0, 1, 5012) 'Higiene e segurança
        InsereModuloComMatriz(526, 4, "", "", 24.0, 1, 5013) 'Oficina Geral
        InsereModuloComMatriz(526, 5, "", "", 24.0, 1, 5014) 'Noções de máquinas
        InsereModuloComMatriz(526, 6, "", "", 24.0, 1, 5015) 'Manutenção de máquinas
        InsereModuloComMatriz(526, 7, "", "", 24.0, 1, 5016) 'Soldadura
        InsereModuloComMatriz(526, 8, "", "", 24.0, 1, 5017) 'Formação Integrada
        InsereModuloComMatriz(526, 9, "", "", 24.0, 1, 5018) 'Dinâmica de grupo e comunicação

        InsereModuloComMatriz(525, 1, "", "", 27.0, 1, 5001) 'Informática Introdutória
        InsereModuloComMatriz(525, 2, "", "", 24.0, 1, 5002) 'Electricidade Básica
        InsereModuloComMatriz(525, 3, "", "", 24.0, 1, 5003) 'Desenho Técnico
        InsereModuloComMatriz(525, 4, "", "", 24.0, 1, 5004) 'Electrotecnia
        InsereModuloComMatriz(525, 5, "", "", 24.0, 1, 5005) 'Oficina Geral
        InsereModuloComMatriz(525, 6, "", "", 24.0, 1, 5006) 'Instalações Eléctricas
        InsereModuloComMatriz(525, 7, "", "", 24.0, 1, 5007) 'Manutenção de Máquinas Eléctricas
        InsereModuloComMatriz(525, 8, "", "", 24.0, 1, 5008) 'Módulo de Direcção eletrónica
        InsereModuloComMatriz(525, 9, "", "", 24.0, 1, 5009) 'Formação Integrada

        InsereModuloComMatriz(529, 1, "", "", 36.0, 1, 4337) 'Tecnologia Mecânica é variante da Tecnologia Mecânica I 
        InsereModuloComMatriz(529, 2, "", "", 36.0, 1, 4338) 'Desenho Técnico é variante da Desenho Técnico I
        InsereModuloComMatriz(529, 3, "", "", 36.0, 1, 4339) 'Electricidade e electrónica é variante de Física Tecnológica
        InsereModuloComMatriz(529, 4, "", "", 36.0, 1, 4340) 'Manutenção tem de ERESV2
        InsereModuloComMatriz(529, 5, "", "", 36.0, 1, 4341) 'Frio industrial é de Manutenção 
        InsereModuloComMatriz(529, 6, "", "", 36.0, 1, 4342) 'Estágio é Estágio

        InsereModuloComMatriz(530, 1, "", "", 36.0, 1, 4343) 'Eletricidade e electrónica é de Física Tecnológica
        InsereModuloComMatriz(530, 2, "", "", 36.0, 1, 4344) 'Mecânica é variante da Tecnologia Mecânica I
        InsereModuloComMatriz(530, 3, "", "", 36.0, 1, 4345) 'Materiais, Serralharia e Soldadura 
        InsereModuloComMatriz(530, 4, "", "", 36.0, 1, 4346) ' Manutenção tem de ERESV2
        InsereModuloComMatriz(530, 5, "", "", 36.0, 1, 4347) 'Robótica Industrial é Projeto
        InsereModuloComMatriz(530, 6, "", "", 36.0, 1, 4348) 'Estágio é Estágio
    End Sub


End Class
