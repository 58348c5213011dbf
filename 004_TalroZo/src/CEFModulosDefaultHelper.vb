' Builds two fixed catalogues of course modules, one for the sociocultural component and one for
' the scientific component, each keyed by an integer discipline id, and answers which modules
' belong to a given CEF type. The constructor fills both dictionaries. Each Modulo carries four
' flags, Tipo2 to Tipo5, and GetListaModulos picks a dictionary from its sociocultural argument,
' then keeps the modules whose flag matches tipoCEF. Several keys point at one shared List
' instance, and some lists share the same Modulo objects. The type 2, 4 and 5 results, and the
' scientific type 3 result, hold the catalogue's own Modulo objects, not separate ones. A tipoCEF
' outside 2 to 5 yields a new empty list.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Objects

''' <summary>
''' Every instance builds its own pair of dictionaries in the constructor, so the catalogue is
''' rebuilt each time this helper is created and is never changed afterwards by the code here.
''' </summary>
Public Class CEFModulosDefaultHelper

    ''' <summary>
    ''' Maps a discipline id to every scientific-component module of that discipline across all CEF
    ''' types. GetListaModulos narrows the pool by type. Keys 13 and 1009, keys 32, 431 and 754, and
    ''' keys 68 and 530 each point at one List object, so a change made through one key shows under
    ''' the others.
    ''' </summary>
    Private dicDisciplinasModulosCientificos As New Dictionary(Of Integer, List(Of Modulo))
    ''' <summary>
    ''' Maps a discipline id to every sociocultural-component module of that discipline across all
    ''' CEF types. Keys 4, 168 and 379 share one List object. Ids 13 to 16 also appear in the
    ''' scientific dictionary with a different list, so the sociocultural flag decides which one is
    ''' read.
    ''' </summary>
    Private dicDisciplinasModulosSociocultural As New Dictionary(Of Integer, List(Of Modulo))

    ''' <summary>
    ''' One catalogue entry. Equality is not overridden here, so LINQ set operations and lookups
    ''' compare Modulo objects by reference, not by Codigo or Nome.
    ''' </summary>
    Public Class Modulo
        ''' <summary>
        ''' Codigo is a free-form string, not a number: it holds values such as "10", "A1" or "FM2".
        ''' It is not unique within a discipline's pool, because key 70 reuses "1" to "4" for
        ''' different modules under different types.
        ''' </summary>
        Public Property Codigo As String
        Public Property Nome As String
        ''' <summary>
        ''' Carga is a Double so half values such as 16.5 fit. Some entries use 0, and the
        ''' sociocultural type 3 path of GetListaModulos overwrites it for discipline 71.
        ''' </summary>
        Public Property Carga As Double


        ''' <summary>
        ''' Tipo2 to Tipo5 line up one-to-one with tipoCEF values 2 to 5 in GetListaModulos. A
        ''' module with several flags set appears in the list of each of those types.
        ''' </summary>
        Public Property Tipo2 As Boolean
        Public Property Tipo3 As Boolean
        Public Property Tipo4 As Boolean
        Public Property Tipo5 As Boolean

        ''' <summary>
        ''' tipo4 and tipo5 default to False. Calls that leave a gap, as in "False, False, , True",
        ''' skip tipo4 and set only tipo5. A call with just five arguments marks the module for
        ''' types 2 and 3 at most.
        ''' </summary>
        Public Sub New(cod As String, nome As String, carga As Double, tipo2 As Boolean, tipo3 As Boolean, Optional tipo4 As Boolean = False, Optional tipo5 As Boolean = False)
            MyClass.Codigo = cod
            MyClass.Nome = nome
            MyClass.Carga = carga
            MyClass.Tipo2 = tipo2
            MyClass.Tipo3 = tipo3
            MyClass.Tipo4 = tipo4
            MyClass.Tipo5 = tipo5
        End Sub
    End Class

    ''' <summary>
    ''' Fills both dictionaries by assignment through the indexer, so a later assignment to the same
    ''' key would replace an earlier one rather than add to it. Lists built into local variables
    ''' first are reused as whole objects under several keys.
    ''' </summary>
    Public Sub New()

        ' Under the optional-argument rule, entries "10" to "14" are type 2 only, "15" and "16"
        ' are types 2 and 3, "19" and "20" are type 4 only, and "21" to "27" are type 5 only. For
        ' example, type 5 gives seven modules totalling 15+22+24+24+33+18+18 = 154.
        dicDisciplinasModulosSociocultural(4) = New List(Of Modulo) From {
             New Modulo("10", "Textos informativos diversos (expositivos-explicativos (ciência, técnica, vida))", 20, True, False),
             New Modulo("11", "Textos narrativos e de teatro (séc.XIX e XX)", 30, True, False),
             New Modulo("12", "Textos dos media (notícia, reportagem, entrevista)", 25, True, False),
             New Modulo("13", "Textos expressivos e textos poéticos (poemas selecionados de autores portugueses)", 24, True, False),
             New Modulo("14", "Textos narrativos/descritivos (literatura de viagens/aventuras)", 25, True, False),
             New Modulo("15", "Textos de teatro (o teatro de Gil Vicente)", 16, True, True),
             New Modulo("16", "Textos épicos (a épica camoniana)", 20, True, True),
             New Modulo("19", "Texto dos media (exposições, espetáculos, televisão, livros, filmes)", 20, False, False, True),
             New Modulo("20", "Textos narrativos/descritivos (conto/novela de autores do séc.XX)", 16, False, False, True),
             New Modulo("21", "Textos líricos", 15, False, False, , True),
             New Modulo("22", "Texto dos media", 22, False, False, , True),
             New Modulo("23", "Textos argumentativos", 24, False, False, , True),
             New Modulo("24", "Textos de teatro", 24, False, False, , True),
             New Modulo("25", "Textos narrativos/descritivos e textos líricos", 33, False, False, , True),
             New Modulo("26", "Textos épico-líricos", 18, False, False, , True),
             New Modulo("27", "Texto de teatro", 18, False, False, , True)}
        ' This stores the same List reference, not a copy, so keys 168 and 379 always return the
        ' same filtered content as key 4.
        dicDisciplinasModulosSociocultural(168) = dicDisciplinasModulosSociocultural(4)
        dicDisciplinasModulosSociocultural(379) = dicDisciplinasModulosSociocultural(4)

        'Português
        Dim tempPort As New List(Of Modulo)
        ' The same tempPort list is used three ways. It is the scientific list for keys 13 and
        ' 1009 and the tail of the sociocultural list for key 13. All three therefore share the
        ' same ten Modulo objects.
        tempPort.AddRange(New Modulo() {
                          New Modulo("1", "O Mundo Pessoal e Quotidiano", 36, True, False),
                          New Modulo("2", "Vivências e Convivências", 36, True, False),
                          New Modulo("3", "Padrões de Vida", 36, True, False),
                          New Modulo("4", "Comunicação e Sociedade", 36, True, True, True),
                          New Modulo("5", "A Vida Profissional", 36, True, True, True, True),
                          New Modulo("6", "O Ambiente e o Consumo", 36, True, True, True, True),
                          New Modulo("7", "O Mundo Tecnológico", 36, False, False, False, True),
                          New Modulo("8", "Os Jovens na Era Global", 36, False, False, False, True),
                          New Modulo("9", "O Mundo de Trabalho", 36, False, False, False, True),
                          New Modulo("10", "Línguas e Cidadania", 36, False, False, False, True)
                          })
        ' Union uses the default comparer, which compares by reference, so all twelve objects
        ' survive and the two new entries come first. For sociocultural key 13, type 5 returns the
        ' extra "3" and "4" plus tempPort's "5" to "10", so 8 modules of 36 (288). Type 4 returns
        ' only "4", "5" and "6", because the two extra entries are type 5 only.
        dicDisciplinasModulosSociocultural(13) = New Modulo() {
                          New Modulo("3", "Padrões de Vida", 36, False, False, False, True),
                          New Modulo("4", "Comunicação e Sociedade", 36, False, False, False, True)
                          }.Union(tempPort).ToList
        ' Scientific key 13 has no extra type 5 entries, so its type 5 result is six modules, "5"
        ' to "10", against eight on the sociocultural side.
        dicDisciplinasModulosCientificos(13) = tempPort
        ' This stores the same reference as key 13, so 1009 and 13 always give identical
        ' scientific results.
        dicDisciplinasModulosCientificos(1009) = tempPort

        ' Francês
        Dim tempFrances As New List(Of Modulo)
        ' This follows the same pattern as Português. Codes start at "0" here, so flags, not code
        ' values, decide which modules each type gets. For example, type 4 gets "3", "4" and "5".
        tempFrances.AddRange(New Modulo() {
                           New Modulo("0", "Vivre en français", 36, True, False),
                           New Modulo("1", "Organiser le quotidien", 36, True, False),
                           New Modulo("2", "Choisir un espace de vie", 36, True, False),
                           New Modulo("3", "Chercher du travail", 36, True, True, True),
                           New Modulo("4", "Etre au courant", 36, True, True, True, True),
                           New Modulo("5", "Profiter de la vie", 36, True, True, True, True),
                           New Modulo("6", "Penser l’avenir", 36, False, False, False, True),
                           New Modulo("7", "Construire l’Europe", 36, False, False, False, True),
                           New Modulo("8", "Partager les cultures", 36, False, False, False, True),
                           New Modulo("9", "Découvrir une oeuvre", 36, False, False, False, True)
                           })
        ' This builds the sociocultural list for key 14 like key 13. "2" and "3" are prepended as
        ' type 5 only, so type 5 yields those two plus "4" to "9", eight in all.
        dicDisciplinasModulosSociocultural(14) = New Modulo() {
                          New Modulo("2", "Choisir un espace de vie", 36, False, False, False, True),
                          New Modulo("3", "Chercher du travail", 36, False, False, False, True)
                          }.Union(tempFrances).ToList
        ' The scientific list for key 14 is the bare tempFrances, without the two prepended type 5
        ' entries.
        dicDisciplinasModulosCientificos(14) = tempFrances

        ' Inglês
        Dim tempIngles As New List(Of Modulo)
        ' This has the same flag layout as Português: "1" to "3" are type 2, "4" adds types 3 and
        ' 4, "5" and "6" carry all four types, and "7" to "10" are type 5 only.
        tempIngles.AddRange(New Modulo() {
                          New Modulo("1", "Eu, o Meu Mundo e as Minhas Línguas", 36, True, False),
                          New Modulo("2", "Vida Social: Relações Interpessoais e Atividades Conjuntas", 36, True, False),
                          New Modulo("3", "Vida Familiar Hoje: Rotinas e Estilos de Vida", 36, True, False),
                          New Modulo("4", "A Internet como Meio Privilegiado de Informação e Comunicação", 36, True, True, True),
                          New Modulo("5", "Vida Profissional: Expetativas e Projetos", 36, True, True, True, True),
                          New Modulo("6", "Consumo e Proteção Ambiental", 36, True, True, True, True),
                          New Modulo("7", "Os Media e as Tecnologias da Informação e da Comunicação", 36, False, False, False, True),
                          New Modulo("8", "Os Jovens e o Mundo à Sua Volta", 36, False, False, False, True),
                          New Modulo("9", "Padrões de Vida: Trabalho e Lazer", 36, False, False, False, True),
                          New Modulo("10", "Comunidade Internacional: Cidadania e Línguas na Era Global", 36, False, False, False, True)
                          })
        ' "3" and "4" are prepended as type 5 only, so sociocultural key 15 yields eight type 5
        ' modules against six on the scientific side.
        dicDisciplinasModulosSociocultural(15) = New Modulo() {
                          New Modulo("3", "Vida Familiar Hoje: Rotinas e Estilos de Vida", 36, False, False, False, True),
                          New Modulo("4", "A Internet como Meio Privilegiado de Informação e Comunicação", 36, False, False, False, True)
                          }.Union(tempIngles).ToList
        ' Scientific key 15 shares the tempIngles objects with the sociocultural list built just
        ' above.
        dicDisciplinasModulosCientificos(15) = tempIngles

        'Geografia
        Dim tempGeografia As New List(Of Modulo)
        ' This has the same flag layout as Português and Inglês, under the discipline id 16 used
        ' in both dictionaries below.
        tempGeografia.AddRange(New Modulo() {
                          New Modulo("1", "Eu na Escola", 36, True, False),
                          New Modulo("2", "Vivências e Convivências", 36, True, False),
                          New Modulo("3", "Lugares e Transportes", 36, True, False),
                          New Modulo("4", "Serviços e Consumo", 36, True, True, True),
                          New Modulo("5", "Saúde e Cuidados Pessoais", 36, True, True, True, True),
                          New Modulo("6", "Organização do Trabalho", 36, True, True, True, True),
                          New Modulo("7", "Tempo de Lazer", 36, False, False, False, True),
                          New Modulo("8", "Juventude e Cidadania", 36, False, False, False, True),
                          New Modulo("9", "Língua e Comunicação", 36, False, False, False, True),
                          New Modulo("10", "O Mundo do Trabalho", 36, False, False, False, True)
                          })
        ' This prepends "3" and "4" as type 5 only. With Union comparing by reference, these sit
        ' alongside tempGeografia's own "3" and "4", which are type 2 and type 2/3/4 entries.
        dicDisciplinasModulosSociocultural(16) = New Modulo() {
                          New Modulo("3", "Lugares e Transportes", 36, False, False, False, True),
                          New Modulo("4", "Serviços e Consumo", 36, False, False, False, True)
                          }.Union(tempGeografia).ToList
        ' Scientific key 16 is tempGeografia alone, so its type 5 list is "5" to "10".
        dicDisciplinasModulosCientificos(16) = tempGeografia

        'Educação Física
        dicDisciplinasModulosSociocultural(20) = New List(Of Modulo) From {
           New Modulo("A1", "Jogos Desportivos Coletivos", 0, True, True, True, True),
           New Modulo("A2", "Ginástica ou Atletismo", 0, True, True, True, True),
           New Modulo("A3", "Outras Atividades Físicas Desportivas", 0, True, True, True, True),
           New Modulo("A4", "Atividades de Exploração da Natureza", 0, True, True, True, True),
           New Modulo("A5", "Dança", 0, True, True, True, True),
           New Modulo("B", "Aptidão Física", 0, True, True, True, True),
           New Modulo("C2", "Conhecimentos sobre desenvolvimento da Condição Física", 0, True, True, False, False),
           New Modulo("C3", "Conhecimentos sobre o contexto onde se realizam as Atividades Físicas", 0, True, True, False, False),
           New Modulo("C1", "Conhecimentos sobre desenvolvimento da Condição Física", 0, True, True, True, False),
           New Modulo("C2", "Conhecimentos sobre o contexto onde se realizam as Atividades Físicas", 0, False, False, True, False),
           New Modulo("C4", "Conhecimentos sobre o contexto onde se realizam as Atividades Físicas", 0, False, False, True, False),
           New Modulo("C3", "Conhecimentos sobre desenvolvimento da Condição Física", 0, False, False, False, True)
        }

        'Ciências Naturais
        dicDisciplinasModulosCientificos(31) = New List(Of Modulo) From {
           New Modulo("1", "A Terra é um Planeta Especial", 25, True, False),
           New Modulo("2", "Os Seres Vivos Utilizam a Terra", 25, True, False),
           New Modulo("3", "É Preciso Cuidar da Terra", 20, True, False),
           New Modulo("4", "O Organismo Humano é um Sistema", 20, True, True)
       }

        'Matemática
        dicDisciplinasModulosCientificos(65) = New List(Of Modulo) From {
           New Modulo("8", "Geometria Intuitiva", 24, True, False),
           New Modulo("9", "Das Equações aos Números", 24, True, False),
           New Modulo("10", "Do Plano ao Espaço", 24, True, False),
           New Modulo("11", "Estatística e Probabilidades", 24, True, False),
           New Modulo("12", "Funções e Gráficos", 24, True, False),
           New Modulo("13", "Triângulo Retângulo", 24, True, False),
           New Modulo("14", "Geometria do Círculo", 18, True, True),
           New Modulo("15", "Aproximações e Inequações", 18, True, True),
           New Modulo("18", "Geometria", 36, False, False, True),
           New Modulo("19", "Padrões Geométricos", 30, False, False, False, True),
           New Modulo("20", "Estatística", 28, False, False, False, True),
           New Modulo("21", "Funções Polinomiais", 30, False, False, False, True),
           New Modulo("22", "Funções Periódicas e Não Periódicas", 30, False, False, False, True),
           New Modulo("23", "Taxa de Variação", 30, False, False, False, True),
           New Modulo("24", "Estatística Computacional", 30, False, False, False, True),
           New Modulo("25", "Probabilidade", 24, False, False, False, True),
           New Modulo("26", "Modelos Discretos", 24, False, False, False, True),
           New Modulo("27", "Funções de Crescimento", 24, False, False, False, True),
           New Modulo("28", "Otimização", 24, False, False, False, True)
       }

        'Artes Visuais
        dicDisciplinasModulosCientificos(67) = New List(Of Modulo) From {
           New Modulo("1", "Expressão Plástica", 18, True, False),
           New Modulo("2", "Desenho de Observação", 16.5, True, False),
           New Modulo("3", "Expressão da Cor", 16.5, True, False),
           New Modulo("4", "Desenho Geométrico", 19.5, True, False),
           New Modulo("5", "Metodologia Projetual Aplicada", 21.5, True, True)
       }

        'Desenho Geométrico
        Dim tempDesenhoGeo = New List(Of Modulo) From {
           New Modulo("1", "Materiais e Técnicas de Desenho I", 15, True, False),
           New Modulo("2", "O Desenho e a Cor I", 16.5, True, False),
           New Modulo("3", "Desenho Geométrico I", 18, True, False),
           New Modulo("4", "Desenho de Observação I", 21, True, False),
           New Modulo("5", "O Desenho no Processo de Design I", 21, False, True)
       }
        ' Key 69 gets whatever TalroZoExtensions.Clone returns for the local list. By the flags,
        ' type 2 gives modules "1" to "4" (15+16.5+18+21 = 70.5), type 3 gives only "5", and types
        ' 4 and 5 give nothing.
        dicDisciplinasModulosCientificos(69) = TalroZoExtensions.Clone(tempDesenhoGeo)


        ' Psicologia
        dicDisciplinasModulosCientificos(70) = New List(Of Modulo) From {
           New Modulo("1", "Crescer e Desenvolver-se", 24, True, True),
           New Modulo("2", "Pensar, Sentir e Agir", 33, True, True),
           New Modulo("3", "Comunicar e Relacionar-se", 33, True, True),
           New Modulo("4", "Construção do Projeto de Vida", 0, True, True),
           New Modulo("1", "(Re)descobrindo a Psicologia", 18, False, False, False, True),
           New Modulo("2", "O desenvolvimento humano: percurso de vida e comportamento", 30, False, False, False, True),
           New Modulo("3", "O domínio intrapessoal da cognição, emoção e motivação", 30, False, False, False, True),
           New Modulo("4", "Aprender como se aprende", 30, False, False, False, True),
           New Modulo("5", "Dinâmica dos grupos e relações interpessoais", 33, False, False, False, True),
           New Modulo("6", "Socialização e contextos", 18, False, False, False, True),
           New Modulo("7", "Da diferença dos comportamentos à diferenciação na intervenção", 33, False, False, False, True),
           New Modulo("8", "Construção do futuro e gestão de carreira", 36, False, False, False, True)
       }

        'TIC
        dicDisciplinasModulosSociocultural(71) = New List(Of Modulo) From {
           New Modulo("1", "Conceitos Essenciais e Sistema Operativo em Ambiente Gráfico", 20, True, True),
           New Modulo("2", "Processamento de Texto", 20, True, True),
           New Modulo("3", "Utilização da Internet", 20, True, True),
           New Modulo("4", "Criação de Apresentações", 20, True, True),
           New Modulo("A1", "Folha de Cálculo", 0, True, True),
           New Modulo("A2", "Criação de Páginas Web", 0, True, True),
           New Modulo("A3", "Sistema Operativo Linux", 0, True, True, True, True),
           New Modulo("A4", "Aquisição e Tratamento de Imagem Estática", 0, False, False, True, True),
           New Modulo("A5", "Aquisição e Tratamento de Imagem Vetorial", 0, False, False, True, True),
           New Modulo("5", "Folha de Cálculo", 10, False, False, True),
           New Modulo("6", "Gestão de Base de Dados", 10, False, False, True),
           New Modulo("7", "Criação de Páginas Web", 20, False, False, False, True)
       }

        ' EDC
        dicDisciplinasModulosSociocultural(72) = New List(Of Modulo) From {
            New Modulo("A1", "Empregabilidade I: Comunicação e Relações Interpessoais", 15, True, True),
            New Modulo("A2", "Empregabilidade II: Mudanças Profissionais e Mercado de Trabalho", 15, True, True),
            New Modulo("A3", "Empregabilidade III: Enquadramento Socioprofissional", 15, True, True),
            New Modulo("A4", "Empregabilidade IV: Integração no Mundo do Trabalho", 15, True, True),
            New Modulo("B1", "Organização do Estado Democrático: A Nossa Democracia", 15, True, True),
            New Modulo("B2", "Participação na Democracia I: Para que servem os Partidos", 15, True, True),
            New Modulo("B3", "Participação na Democracia II: Todos somos Fregueses", 15, True, True),
            New Modulo("B4", "Direitos de Cidadania: O Direito de Todos termos Direitos", 15, True, True),
            New Modulo("B5", "Lusofonia: A Língua Portuguesa para além de Portugal", 15, True, True),
            New Modulo("B6", "Funcionamento da UE: A Europa Unida", 15, True, True),
            New Modulo("B7", "Organizações Internacionais: As Nações (Des)Unidas", 15, True, True),
            New Modulo("B8", "Direitos Humanos: A Longa História dos Direitos e Liberdades", 15, True, True),
            New Modulo("B9", "Identidade e Democracia: Elementos da História de Portugal", 15, True, True),
            New Modulo("B10", "Guerra e Paz: Da 2ª Guerra Mundial ao 11 de Setembro", 15, True, True),
            New Modulo("C1", "Responsabilidade: Responder perante a Responsabilidade", 15, True, True),
            New Modulo("C2", "Discriminação e Racismo: Todos Diferentes, Todos Iguais", 15, True, True),
            New Modulo("C3", "Autoridade: Porque precisamos de Autoridade?", 15, True, True),
            New Modulo("C4", "Compreender os Media I: Os Antigos e os Novos", 15, True, True),
            New Modulo("C5", "Compreender os Media II: Quem faz a Agenda das Notícias?", 15, True, True),
            New Modulo("C6", "Património e Cultura: A Nossa Identidade", 15, True, True),
            New Modulo("C7", "Sociedade Civil: As Múltiplas Pertenças", 15, True, True),
            New Modulo("C8", "Fecundidade e Envelhecimento: Famílias em Mudança", 15, True, True),
            New Modulo("C9", "Género e Igualdade: Todos os Homens são Livres, e as Mulheres?", 15, True, True),
            New Modulo("C10", "Promover a Saúde: As Doenças do Nosso Tempo", 15, True, True),
            New Modulo("D1", "Ambiente e Desenvolvimento I: Problemas Globais, Soluções Locais", 15, True, True),
            New Modulo("D2", "Ambiente e Desenvolvimento II: Um Mundo de Contrastes", 15, True, True),
            New Modulo("D3", "Coesão Económica e Social: Aproximar as Regiões da Europa", 15, True, True),
            New Modulo("D4", "Consumo Esclarecido: Todos somos Consumidores", 15, True, True),
            New Modulo("D5", "Urbanização Sustentável: Viver (n)as nossas Cidades", 15, True, True),
            New Modulo("D6", "Globalização e Comércio: Atores do Sistema Mundo", 15, True, True),
            New Modulo("D7", "Problemas Globais: Conseguir Água e Alimentos", 15, True, True),
            New Modulo("D8", "Prevenção e Riscos: Desastres e Catástrofes Ambientais", 15, True, True),
            New Modulo("D9", "Redução das Desigualdades: A Luta Contra a Pobreza", 15, True, True),
            New Modulo("D10", "Desenvolvimento Rural: Vida e Paisagem além da Cidade", 15, True, True)
            }

        ' HSST
        dicDisciplinasModulosSociocultural(73) = New List(Of Modulo) From {
            New Modulo("3", "Introdução à Higiene, Segurança e Saúde no Trabalho II", 18, True, True, True),
            New Modulo("4", "Prevenção de riscos profissionais II", 12, True, True, True),
            New Modulo("6", "Introdução à Higiene, Segurança e Saúde no Trabalho III", 16.5, False, False, False, True),
            New Modulo("7", "Prevenção de riscos profissionais III", 13.5, False, False, False, True)
        }

        ' FQ
        dicDisciplinasModulosCientificos(431) = New List(Of Modulo) From {
           New Modulo("FM1", "A Medida", 5, True, True),
           New Modulo("FM2", "Movimentos e Forças I", 10, True, True),
           New Modulo("FM3", "Circuitos Elétricos", 10, True, True),
           New Modulo("FM4", "Produção e Consumo de Energia", 10, True, True),
           New Modulo("FM5", "Luz e Som", 10, True, True),
           New Modulo("QM1", "Segurança em Laboratórios de Química", 5, True, True),
           New Modulo("QM2", "Materiais", 15, True, True),
           New Modulo("QM3", "Elementos Químicos", 15, True, True),
           New Modulo("QM4", "Reações Químicas", 10, True, True)
        }
        ' Every FQ entry is marked for types 2 and 3 only, so keys 431, 32 and 754 return all nine
        ' modules for those types and an empty list for 4 and 5.
        dicDisciplinasModulosCientificos(32) = dicDisciplinasModulosCientificos(431)
        ' This stores the same List reference as key 431, like key 32 above.
        dicDisciplinasModulosCientificos(754) = dicDisciplinasModulosCientificos(431)

        ' EPE
        dicDisciplinasModulosCientificos(530) = New List(Of Modulo) From {
           New Modulo("1", "A Atividade Económica", 18, True, True),
           New Modulo("2", "A Produção e as Empresas", 27, True, True),
           New Modulo("3", "A Atividade da Distribuição", 18, True, True),
           New Modulo("4", "O Consumo e os Consumidores", 27, True, True)
        }
        ' Key 68 shares the EPE list of key 530. All four entries are types 2 and 3, giving
        ' 18+27+18+27 = 90 for either type.
        dicDisciplinasModulosCientificos(68) = dicDisciplinasModulosCientificos(530)

        ' Key 187 holds a single module flagged only for type 4, so every other type returns an
        ' empty list for it.
        dicDisciplinasModulosCientificos(187) = New List(Of Modulo) From {
           New Modulo("3", "Biologia e Cidadania", 36, False, False, True)
        }

        ' ECO_A
        dicDisciplinasModulosSociocultural(340) = New List(Of Modulo) From {
           New Modulo("A1", "Empregabilidade I: Comunicação e Relações Interpessoais", 15, False, False, True, True),
           New Modulo("A2", "Empregabilidade II: Mudanças Profissionais e Mercado de Trabalho", 15, False, False, True, True),
           New Modulo("A3", "Empregabilidade III: Enquadramento Socioprofissional", 15, False, False, True, True),
           New Modulo("A4", "Empregabilidade IV: Integração no Mundo do Trabalho", 15, False, False, True, True),
           New Modulo("B1", "Organização do Estado Democrático: A Nossa Democracia", 15, False, False, True, True),
           New Modulo("B2", "Participação na Democracia I: Para que servem os Partidos", 15, False, False, True, True),
           New Modulo("B3", "Participação na Democracia II: Todos somos Fregueses", 15, False, False, True, True),
           New Modulo("B4", "Direitos de Cidadania: O Direito de Todos termos Direitos", 15, False, False, True, True),
           New Modulo("B5", "Lusofonia: A Língua Portuguesa para além de Portugal", 15, False, False, True, True),
           New Modulo("B6", "Funcionamento da UE: A Europa Unida", 15, False, False, True, True),
           New Modulo("B7", "Organizações Internacionais: As Nações (Des)Unidas", 15, False, False, True, True),
           New Modulo("B8", "Direitos Humanos: A Longa História dos Direitos e Liberdades", 15, False, False, True, True),
           New Modulo("B9", "Identidade e Democracia: Elementos da História de Portugal", 15, False, False, True, True),
           New Modulo("B10", "Guerra e Paz: Da 2ª Guerra Mundial ao 11 de Setembro", 15, False, False, True, True),
           New Modulo("C1", "Responsabilidade: Responder perante a Responsabilidade", 15, False, False, True, True),
           New Modulo("C2", "Discriminação e Racismo: Todos Diferentes, Todos Iguais", 15, False, False, True, True),
           New Modulo("C3", "Autoridade: Porque precisamos de Autoridade?", 15, False, False, True, True),
           New Modulo("C4", "Compreender os Media I: Os Antigos e os Novos", 15, False, False, True, True),
           New Modulo("C5", "Compreender os Media II: Quem faz a Agenda das Notícias?", 15, False, False, True, True),
           New Modulo("C6", "Património e Cultura: A Nossa Identidade", 15, False, False, True, True),
           New Modulo("C7", "Sociedade Civil: As Múltiplas Pertenças", 15, False, False, True, True),
           New Modulo("C8", "Fecundidade e Envelhecimento: Famílias em Mudança", 15, False, False, True, True),
           New Modulo("C9", "Género e Igualdade: Todos os Homens são Livres, e as Mulheres?", 15, False, False, True, True),
           New Modulo("C10", "Promover a Saúde: As Doenças do Nosso Tempo", 15, False, False, True, True),
           New Modulo("D1", "Ambiente e Desenvolvimento I: Problemas Globais, Soluções Locais", 15, False, False, True, True),
           New Modulo("D2", "Ambiente e Desenvolvimento II: Um Mundo de Contrastes", 15, False, False, True, True),
           New Modulo("D3", "Coesão Económica e Social: Aproximar as Regiões da Europa", 15, False, False, True, True),
           New Modulo("D4", "Consumo Esclarecido: Todos somos Consumidores", 15, False, False, True, True),
           New Modulo("D5", "Urbanização Sustentável: Viver (n)as nossas Cidades", 15, False, False, True, True),
           New Modulo("D6", "Globalização e Comércio: Atores do Sistema Mundo", 15, False, False, True, True),
           New Modulo("D7", "Problemas Globais: Conseguir Água e Alimentos", 15, False, False, True, True),
           New Modulo("D8", "Prevenção e Riscos: Desastres e Catástrofes Ambientais", 15, False, False, True, True),
           New Modulo("D9", "Redução das Desigualdades: A Luta Contra a Pobreza", 15, False, False, True, True),
           New Modulo("D10", "Desenvolvimento Rural: Vida e Paisagem além da Cidade", 15, False, False, True, True)
        }

        ' Economia A

        dicDisciplinasModulosCientificos(359) = New List(Of Modulo) From {
           New Modulo("3", "Mercados e Preços", 18, False, False, False, True),
           New Modulo("4", "Aspetos do Funcionamento da Atividade Económica", 27, False, False, False, True),
           New Modulo("5", "A Regulação da Atividade Económica – o Papel do Estado", 18, False, False, False, True),
           New Modulo("6", "A Economia Portuguesa no Contexto Internacional", 24, False, False, False, True)
        }

    End Sub

    ''' <summary>
    ''' Returns the modules of one discipline for one CEF type. It picks the dictionary from
    ''' sociocultural, filters on the TipoN flag matching tipoCEF, and builds a new List each time.
    ''' Only tipoCEF 2 to 5 are recognised. Any other value falls through both branches to the empty
    ''' list at the end.
    ''' </summary>
    Public Function GetListaModulos(idDisciplina As Integer, tipoCEF As Integer, sociocultural As Boolean) As List(Of Modulo)

        ' The same id can mean different pools in the two dictionaries, as 13 to 16 do, so this
        ' flag must match the component the caller is listing.
        If (sociocultural) Then
            ' The third argument is a fresh empty list. When the lookup yields it, every filter
            ' below returns an empty list as well.
            Dim listaModulosPool = Collections.Dictionaries.Try(dicDisciplinasModulosSociocultural, idDisciplina, New List(Of Modulo))
            If (tipoCEF = 2) Then
                ' ToList creates a new list, but its elements are the catalogue's own Modulo
                ' objects. Changing a property on a returned item changes what every later call
                ' and every aliased key sees.
                Return listaModulosPool.Where(Function(x) x.Tipo2).ToList()
            ElseIf (tipoCEF = 3) Then
                ' The 5-hour override below is applied to the result of DeepClone rather than to
                ' the ToList result. The ToList result still holds the catalogue's Modulo objects,
                ' so setting Carga on it would rewrite the stored entries for all later calls.
                Dim lista = listaModulosPool.Where(Function(x) x.Tipo3).ToList().DeepClone()
                ' This override is limited to sociocultural discipline 71 and type 3. The other
                ' types of 71, and the scientific branch, return the stored Carga values.
                If (idDisciplina = 71) Then 'Informática SOC -- todos os módulos 5 horas
                    ' Discipline 71 has seven type 3 entries: "1" to "4" at 20 each and "A1" to
                    ' "A3" at 0. After this line each shows 5, so the total becomes 35 instead of
                    ' 80.
                    lista.ForEach(Sub(x) x.Carga = 5)
                End If
                ' Only this type 3 sociocultural path returns a DeepClone result. The other
                ' sociocultural types below return filtered lists of the stored objects.
                Return lista
            ElseIf (tipoCEF = 4) Then
                ' Type 4 keeps entries whose optional tipo4 argument was passed as True. Calls
                ' that skipped it with ", ," are excluded here.
                Return listaModulosPool.Where(Function(x) x.Tipo4).ToList()
            ElseIf (tipoCEF = 5) Then
                ' Type 5 includes the type 5 only entries prepended through Union for ids 13 to
                ' 16, which the scientific branch does not have.
                Return listaModulosPool.Where(Function(x) x.Tipo5).ToList()
            End If
        Else
            ' This is the scientific lookup, again with a fresh empty list as the third argument,
            ' so an absent id filters to an empty result.
            Dim listaModulosPoolCTS = Collections.Dictionaries.Try(dicDisciplinasModulosCientificos, idDisciplina, New List(Of Modulo))
            If (tipoCEF = 2) Then
                ' The scientific branch applies no Carga override for any type. All four results
                ' are filtered lists of the catalogue's own Modulo objects.
                Return listaModulosPoolCTS.Where(Function(x) x.Tipo2).ToList()
            ElseIf (tipoCEF = 3) Then
                ' Scientific type 3 returns the stored values directly. For example, key 65 yields
                ' "14" and "15" at 18 each, 36 in all.
                Return listaModulosPoolCTS.Where(Function(x) x.Tipo3).ToList()
            ElseIf (tipoCEF = 4) Then
                ' For example, key 65 type 4 yields only "18" (36), and key 187 yields its single
                ' "3" (36).
                Return listaModulosPoolCTS.Where(Function(x) x.Tipo4).ToList()
            ElseIf (tipoCEF = 5) Then
                ' For example, key 359 yields all four of its modules, 18+27+18+24 = 87, because
                ' every one of them is type 5 only.
                Return listaModulosPoolCTS.Where(Function(x) x.Tipo5).ToList()
            End If
        End If

        ' This is reached only when tipoCEF is not 2, 3, 4 or 5, whichever dictionary was chosen.
        ' It returns a new list, so callers can add to it without touching the catalogue.
        Return New List(Of Modulo)()

    End Function

End Class
