Namespace DAL
    ''' <summary>
    ''' The FSE code lists that the FSE execution files (physical-execution sheet) write beside the
    ''' school's own values: nationalities and education-and-training areas.
    ''' </summary>
    Public Class FSEService

        ''' <summary>
        ''' The FSE nationality codes: Item1 the FSE code, Item2 the designation written beside it,
        ''' Item3 the country's name that the MISI correspondence is matched on.
        ''' </summary>
        Public Function GetNacionalidades() As List(Of Tuple(Of String, String, String))
            ' Rests on D_NacionalidadeFSE, the FSE nationality code table the upgrade creates and fills (CodigoFSE, Designacao).
            Dim lista As New List(Of Tuple(Of String, String, String))
            ' Every row of the nationality code table is loaded with no filter, and the list keeps
            ' the order the collection returns. An empty table yields an empty list rather than
            ' Nothing. A new list is built on each call, so changing it does not affect later
            ' calls.
            For Each n As NacionalidadeFSE In New NacionalidadeFSECollection().Load()
                ' Item2 and Item3 are both filled from Designacao, so a match made on Item3
                ' compares against the FSE designation text; no separate country name is read
                ' here. CodigoFSE and Designacao pass through as loaded, with no trimming or check
                ' for empty values.
                lista.Add(Tuple.Create(n.CodigoFSE, n.Designacao, n.Designacao))
            Next
            ' The list holds one tuple per loaded row, and nothing here removes duplicate rows
            ' from the table.
            Return lista
        End Function

        ''' <summary>
        ''' The education-and-training areas: Item1 the area code (the CodigoME of the MISI areas),
        ''' Item2 its designation.
        ''' </summary>
        Public Function GetAreasFormacao() As List(Of Tuple(Of String, String))
            ' Rests on the official CNAEF list of education-and-training areas (Portaria n.º 256/2005), whose codes the MISI areas carry as CodigoME.
            Return AreasFormacaoCNAEF.Select(Function(a) Tuple.Create(a(0), a(1))).ToList()
        End Function

        ''' <summary>
        ''' Fixed code and designation pairs read by GetAreasFormacao, which takes element 0 as
        ''' Item1 and element 1 as Item2, so every inner array must hold at least two strings. Codes
        ''' are kept as three-character strings so that leading zeros survive: parsing "010" to an
        ''' integer would give 10. Rows are listed in ascending code order, and GetAreasFormacao
        ''' returns them in that order. Each call builds new tuples from these arrays, and because
        ''' tuples and strings are immutable, callers cannot alter the table through the returned
        ''' list.
        ''' </summary>
        Private Shared ReadOnly AreasFormacaoCNAEF As String()() = {
            New String() {"010", "Programas de base"},
            New String() {"080", "Alfabetização"},
            New String() {"090", "Desenvolvimento pessoal"},
            New String() {"141", "Formação de professores/formadores e ciências da educação"},
            New String() {"142", "Ciências da educação"},
            New String() {"143", "Formação de educadores de infância"},
            New String() {"144", "Formação de professores do ensino básico (1º e 2º ciclos)"},
            New String() {"145", "Formação de professores de áreas disciplinares específicas"},
            New String() {"146", "Formação de professores e formadores de áreas tecnológicas"},
            New String() {"211", "Belas-artes"},
            New String() {"212", "Artes do espectáculo"},
            New String() {"213", "Audiovisuais e produção dos media"},
            New String() {"214", "Design"},
            New String() {"215", "Artesanato"},
            New String() {"221", "Religião e teologia"},
            New String() {"222", "Línguas e literaturas estrangeiras"},
            New String() {"223", "Língua e literatura materna"},
            New String() {"225", "História e arqueologia"},
            New String() {"226", "Filosofia e ética"},
            New String() {"311", "Psicologia"},
            New String() {"312", "Sociologia e outros estudos"},
            New String() {"313", "Ciência política e cidadania"},
            New String() {"314", "Economia"},
            New String() {"321", "Jornalismo e reportagem"},
            New String() {"322", "Biblioteconomia, arquivo e documentação"},
            New String() {"341", "Comércio"},
            New String() {"342", "Marketing e publicidade"},
            New String() {"343", "Finanças, banca e seguros"},
            New String() {"344", "Contabilidade e fiscalidade"},
            New String() {"345", "Gestão e administração"},
            New String() {"346", "Secretariado e trabalho administrativo"},
            New String() {"347", "Enquadramento na organização/empresa"},
            New String() {"380", "Direito"},
            New String() {"421", "Biologia e bioquímica"},
            New String() {"422", "Ciências do ambiente"},
            New String() {"441", "Física"},
            New String() {"442", "Química"},
            New String() {"443", "Ciências da terra"},
            New String() {"461", "Matemática"},
            New String() {"462", "Estatística"},
            New String() {"481", "Ciências informáticas"},
            New String() {"482", "Informática na óptica do utilizador"},
            New String() {"521", "Metalurgia e metalomecânica"},
            New String() {"522", "Electricidade e energia"},
            New String() {"523", "Electrónica e automação"},
            New String() {"524", "Tecnologia dos processos químicos"},
            New String() {"525", "Construção e reparação de veículos a motor"},
            New String() {"541", "Indústrias alimentares"},
            New String() {"542", "Indústrias do têxtil, vestuário, calçado e couro"},
            New String() {"543", "Materiais (indústrias da madeira, cortiça, papel, plástico, vidro e outros)"},
            New String() {"544", "Indústrias extractivas"},
            New String() {"581", "Arquitectura e urbanismo"},
            New String() {"582", "Construção civil e engenharia civil"},
            New String() {"621", "Produção agrícola e animal"},
            New String() {"622", "Floricultura e jardinagem"},
            New String() {"623", "Silvicultura e caça"},
            New String() {"624", "Pescas"},
            New String() {"641", "Ciências veterinárias"},
            New String() {"721", "Medicina"},
            New String() {"723", "Enfermagem"},
            New String() {"724", "Ciências dentárias"},
            New String() {"725", "Tecnologias de diagnóstico e terapêutica"},
            New String() {"726", "Terapia e reabilitação"},
            New String() {"727", "Ciências farmacêuticas"},
            New String() {"729", "Saúde - programas não classificados noutra área de formação"},
            New String() {"761", "Serviços de apoio a crianças e jovens"},
            New String() {"762", "Trabalho social e orientação"},
            New String() {"811", "Hotelaria e restauração"},
            New String() {"812", "Turismo e lazer"},
            New String() {"813", "Desporto"},
            New String() {"814", "Serviços domésticos"},
            New String() {"815", "Cuidados de beleza"},
            New String() {"840", "Serviços de transporte"},
            New String() {"850", "Protecção do ambiente"},
            New String() {"851", "Tecnologia de protecção do ambiente"},
            New String() {"852", "Ambientes naturais e vida selvagem"},
            New String() {"853", "Serviços de higiene e saúde pública"},
            New String() {"861", "Protecção de pessoas e bens"},
            New String() {"862", "Segurança e higiene no trabalho"},
            New String() {"863", "Segurança militar"}
        }

    End Class
End Namespace
