' Translates course codes from the electronic enrolment import into course names, and into ids of
' courses in a supplied DTOCurso list. A shared dictionary maps each code to a portal course name.
' It is filled by InitCursosPortal when the class is first used.
' TryGetNomeCursoPortal_IdCursoInovar and TryGetIdCursoGalmelio look up the trimmed code and
' normalize the name they find. They then pick the first DTOCurso whose lowercased, space-free
' NomeCurso contains that name, and report its PK_Curso. TryGetNomeCursoPortal only returns the
' name. No call order is required, and none of the methods changes the course list it is given.
Imports TalroZo.Importacao.MatriculaElectronica

Namespace Importacao.MatriculaElectronica
''' <summary>
''' Holds no instance state; every member is Shared, so all callers read the same code table.
''' </summary>
Public Class CorrespondenciasHelper

    ''' <summary>
    ''' Keys are course codes exactly as written in InitCursosPortal and are compared
    ''' case-sensitively by the default string comparer, so "cbd" does not find "CBD". Values are
    ''' the portal course names that the matching methods normalize. The initializer runs before the
    ''' class is first used. TryGetNomeCursoPortal_IdCursoInovar replaces the field with a newly
    ''' built table when it finds it Nothing or empty.
    ''' </summary>
    Private Shared CursosPortal As Dictionary(Of String, String) = InitCursosPortal()

    ''' <summary>
    ''' Returns a pair. Item1 is the portal course name, or the code exactly as passed when the code
    ''' is unknown. Item2 is the matched PK_Curso, or 0 when no course matches. For example, "
    ''' 213006 " is trimmed to "213006" and found as "Técnico/a de Multimédia", so the result is
    ''' that name with the id of the first matching course. An unknown "XYZ" comes back as ("XYZ",
    ''' 0). A known code with no matching course still returns the name, paired with 0.
    ''' </summary>
    Friend Shared Function TryGetNomeCursoPortal_IdCursoInovar(codCursoPortal As String, cursosGalmelio As List(Of DTOCurso)) As Tuple(Of String, Integer)
        ' Starts at 0 and stays 0 for every outcome without a match, so callers cannot tell a miss
        ' from a course whose PK_Curso is itself 0.
        Dim cursoTentativas As Integer = 0

        ' Default answer for the early return below: the input code as given, spaces included,
        ' paired with 0.
        Dim result = Tuple.Create(codCursoPortal, cursoTentativas)

        ' Rebuilds the table if it is Nothing or empty, so this method can still resolve names.
        ' TryGetIdCursoGalmelio and TryGetNomeCursoPortal do not rebuild; they fall back to 0 or
        ' the input code instead.
        If CursosPortal Is Nothing OrElse CursosPortal.Any = False Then
            CursosPortal = InitCursosPortal()
        End If

        ' VB Trim strips leading and trailing spaces and turns Nothing into an empty string. A
        ' Nothing code therefore reaches ContainsKey as "" instead of throwing, and misses the
        ' table. Only the lookup uses the trimmed form; the default result above keeps the
        ' original text.
        Dim codCursoPortalTrimmed As String = Trim(codCursoPortal)

        ' Exact, case-sensitive key test. A code that differs only in letter case ends here with
        ' the echoed code and 0, as does a code with a suffix such as "_RFA" that has no entry of
        ' its own.
        If Not CursosPortal.ContainsKey(codCursoPortalTrimmed) Then
            Return result
        End If

        ' Indexed directly because ContainsKey has just confirmed the key; this is a second lookup
        ' of the same key.
        Dim nomeCursoPortal = CursosPortal(codCursoPortalTrimmed)

        ' From here on every return carries the portal name, so callers get a readable name even
        ' when no system course is matched.
        result = Tuple.Create(nomeCursoPortal, cursoTentativas)

        ' Lowercases, turns "técnico/a" into "técnico", drops "variante de " and removes every
        ' space. For example, "Técnico/a de Design - Variante de Design Industrial" becomes
        ' "técnicodedesign-designindustrial". Since all spaces go, double spaces in a name make no
        ' difference. Hyphens, slashes, en dashes, parentheses and accents stay, so the system
        ' name must use the same characters. TryGetIdCursoGalmelio repeats this exact chain; keep
        ' both in step or the two methods will match different courses.
        Dim normalized = nomeCursoPortal.ToLower.Replace("técnico/a", "técnico").Replace("variante de ", "").Replace(" ", "")

        ' Guards the Contains test below. An empty pattern is contained in every string, so
        ' without this check a name that normalizes to nothing would match the first course in the
        ' list. A table value of only spaces, for example, becomes "" once spaces are removed.
        If String.IsNullOrWhiteSpace(normalized) Then
            Return result
        End If

        ' This check comes after the name lookup, so an absent or empty list still yields the
        ' portal name, paired with 0. TryGetIdCursoGalmelio tests the list first instead.
        If cursosGalmelio Is Nothing OrElse cursosGalmelio.Any = False Then
            Return result
        End If

        ' Substring match, not equality: the system name loses only spaces and case, then must
        ' contain the pattern. For example, "Curso Básico de Dança" gives "cursobásicodedança".
        ' That pattern is contained in "Curso Básico de Dança (2.º Ciclo)" and in the 3.º Ciclo
        ' name, so whichever comes first in cursosGalmelio wins. "/a" and "variante de" are not
        ' removed from the system name. A system name spelled "Técnico/a de Multimédia" becomes
        ' "técnico/ademultimédia", which does not contain "técnicodemultimédia". Every NomeCurso
        ' in the list needs to be set, since it is dereferenced for each element tested.
        Dim cursoGalmelio = cursosGalmelio.Find(Function(x) x.NomeCurso.Replace(" ", "").ToLower.Contains(normalized))

        ' Find returns Nothing when no element matches, which leaves the id at 0.
        If cursoGalmelio IsNot Nothing Then
            ' Only the first matching element is read; later courses that also contain the pattern
            ' are never considered.
            cursoTentativas = cursoGalmelio.PK_Curso
        End If

        ' Built as a new tuple because Tuple properties are read-only. Item1 is the portal name
        ' whether or not a course matched.
        Return Tuple.Create(nomeCursoPortal, cursoTentativas)
    End Function
    ''' <summary>
    ''' Same lookup and matching as TryGetNomeCursoPortal_IdCursoInovar, but returns only the id,
    ''' with 0 for every failure case. The course list is checked before the code is looked up.
    ''' </summary>
    Friend Shared Function TryGetIdCursoGalmelio(codCursoPortal As String, cursosGalmelio As List(Of DTOCurso)) As Integer

        ' Checked before any table lookup, so an empty list returns 0 without touching the code.
        ' Since only the id is returned, the order makes no difference to the result.
        If cursosGalmelio Is Nothing OrElse cursosGalmelio.Any = False Then
            Return 0
        End If

        ' Unlike TryGetNomeCursoPortal_IdCursoInovar, this method does not rebuild the table. A
        ' Nothing or empty table gives 0 for every code until that other method rebuilds it.
        If CursosPortal Is Nothing OrElse CursosPortal.Any = False Then
            Return 0
        End If

        ' Nothing becomes "" here as well, which is not a key, so a Nothing code yields 0.
        Dim codCursoPortalTrimmed As String = Trim(codCursoPortal)

        ' Unknown codes and codes that differ from a key only in letter case yield 0.
        If Not CursosPortal.ContainsKey(codCursoPortalTrimmed) Then
            Return 0
        End If

        Dim nomeCursoPortal = CursosPortal(codCursoPortalTrimmed)

        ' Must stay identical to the normalization in TryGetNomeCursoPortal_IdCursoInovar, so
        ' both methods agree on which course a code maps to.
        Dim normalized = nomeCursoPortal.ToLower.Replace("técnico/a", "técnico").Replace("variante de ", "").Replace(" ", "")

        ' Contains("") is true for every string, so this stops an empty pattern from picking
        ' whatever course happens to be first in the list.
        If String.IsNullOrWhiteSpace(normalized) Then
            Return 0
        End If

        ' A system name "Técnico de Multimédia" lowercases and loses its spaces to
        ' "técnicodemultimédia". That contains the pattern from "213006", so such a course's
        ' PK_Curso is returned. If several names contain the pattern, list order decides.
        Dim cursoGalmelio = cursosGalmelio.Find(Function(x) x.NomeCurso.Replace(" ", "").ToLower.Contains(normalized))

        If cursoGalmelio IsNot Nothing Then
            Return cursoGalmelio.PK_Curso
        End If

        ' 0 doubles as not-found here, exactly as in the tuple method.
        Return 0
    End Function

    ''' <summary>
    ''' Name-only lookup with no trimming, no normalization and no course list. A known code returns
    ''' its portal name, and anything else returns the argument itself. For example, "CSD" gives
    ''' "Curso Secundário de Dança", while " CSD" with a leading space is not a key and comes back
    ''' as " CSD". A Nothing argument goes straight to ContainsKey, which throws
    ''' ArgumentNullException.
    ''' </summary>
    Friend Shared Function TryGetNomeCursoPortal(codCurso As String) As String

        ' Only a Nothing table is handled here. An empty table falls through to ContainsKey, which
        ' returns False, so the code is echoed back just the same. The table is never rebuilt by
        ' this method.
        If CursosPortal Is Nothing Then
            Return codCurso
        End If

        If CursosPortal.ContainsKey(codCurso) Then
            Return CursosPortal(codCurso)
        End If

        Return codCurso 'else
    End Function

    ''' <summary>
    ''' Builds the code-to-name table with indexer assignments. The indexer overwrites an existing
    ''' key instead of throwing as Add would, so a code assigned twice keeps its last value and the
    ''' build cannot fail on repeats. No return type is declared, so the dictionary comes back typed
    ''' as Object and is converted when stored in CursosPortal.
    ''' </summary>
    Private Shared Function InitCursosPortal()
        ' A new instance on each call, so the rebuild in TryGetNomeCursoPortal_IdCursoInovar swaps
        ' in a fresh table rather than refilling the old one.
        Dim d As New Dictionary(Of String, String)

        ' "-1" is an ordinary key and returns "Curso Desconhecido". Its normalized form,
        ' "cursodesconhecido", is then matched against the course list like any other name.
        d("-1") = "Curso Desconhecido"
        ' Entry order here affects nothing: lookups go by key, and ties between matching courses
        ' are decided by the order of the course list, not this table.
        d("210AE027") = "Produção Artística"
        d("212362") = "Técnico/a de Produção e Tecnologias da Música"
        d("212AE002") = "Curso Básico de Dança (2.º Ciclo)"
        d("212AE003") = "Curso Básico de Música (2.º Ciclo)"
        d("212AE005") = "Curso Básico de Dança (3.º Ciclo)"
        d("212AE006") = "Curso Básico de Música (3.º Ciclo)"
        d("212AE013") = "Curso Secundário de Canto"
        d("212AE016") = "Curso Secundário de Dança"
        d("212AE035") = "Curso Secundário de Música"
        d("212AE101") = "Curso Básico de Dança (1.º Ciclo)"
        d("212AE102") = "Curso Básico de Música (1.º Ciclo)"
        d("212AE103") = "Curso Básico de Canto Gregoriano (1.º Ciclo)"
        d("212CP004") = "Artes do Espetáculo - Cenografia, Figurinos e Adereços"
        d("212CP008") = "Artes do Espetáculo - Interpretação"
        d("212CP009") = "Artes do Espetáculo - Interpretação e Animação Circenses"
        d("212CP011") = "Artes do Espetáculo - Luz, Som e Efeitos Cénicos"
        d("212CP014") = "Instrumentista de Cordas e de Tecla"
        d("212CP016") = "Instrumentista de Jazz"
        d("212CP017") = "Instrumentista de Sopro e de Percussão"
        d("212CP019") = "Intérprete de Dança Contemporânea"
        ' Each of these three codes is assigned twice with the same name; the second assignment
        ' overwrites the first, leaving one entry per code.
        d("212CP067") = "Básico de Instrumentista de Cordas"
        d("212CP067") = "Básico de Instrumentista de Cordas"
        d("212CP068") = "Básico de Instrumentista de Sopro"
        d("212CP068") = "Básico de Instrumentista de Sopro"
        d("212CP069") = "Básico de Instrumento"
        d("212CP069") = "Básico de Instrumento"
        d("213001") = "Operador/a de Pré-Impressão"
        d("213002") = "Operador/a de Impressão"
        d("213003") = "Operador/a Gráfico/a de Acabamentos"
        ' "_RFA" keys are separate entries and must be passed with the suffix. "213003" and
        ' "213003_RFA" differ in "Gráfico/a" versus "Gráfico". They normalize to
        ' "operador/agráfico/adeacabamentos" and "operador/agráficodeacabamentos", so they can
        ' match different courses.
        d("213003_RFA") = "Operador/a Gráfico de Acabamentos"
        d("213004") = "Técnico/a de Desenho Gráfico"
        d("213005") = "Operador/a de Fotografia"
        d("213006") = "Técnico/a de Multimédia"
        d("213240") = "Técnico/a Especialista em Desenvolvimento de Produtos Multimédia"
        d("213349") = "Técnico/a de Fotografia"
        d("213350") = "Técnico/a de Som"
        d("213351") = "Técnico/a de Vídeo"
        d("213356") = "Técnico/a de Animação 2D e 3D"
        d("213370") = "Técnico/a de Audiovisuais"
        d("213AE007") = "Comunicação Audiovisual"
        d("213AE024") = "Design de Comunicação"
        d("213AE026") = "Imagem Interactiva"
        ' Different codes can share one name, as "213006" and "213CP002" do. Both normalize to
        ' "técnicodemultimédia", so both resolve to the same course id.
        d("213CP002") = "Técnico/a de Multimédia"
        ' This name has no "/a", so the "técnico/a" replacement does nothing. It still normalizes
        ' to "técnicodefotografia", the same pattern "213349" gives from "Técnico/a de
        ' Fotografia".
        d("213CP003") = "Técnico de Fotografia"
        d("213CP02") = "Técnico de Audiovisuais"
        d("213CP242") = "Técnico/a de Artes Gráficas"
        d("213CP244") = "Técnico/a de Desenho Digital 3D"
        d("213CP245") = "Técnico/a de Design Gráfico"
        d("213PP007") = "Curso com Plano Próprio de Artes e Indústrias Gráficas - Via Tecnológica"
        d("213PP012") = "Curso com Plano Próprio de Comunicação e Produção Multimédia (Colégio de S. Gonçalo de Amarante)"
        d("213PP013") = "Curso com Plano Próprio de Comunicação Multimédia (Colégio de Gaia)"
        d("213PP042") = "Curso com Plano Próprio de Produção Gráfica (Salesianos do Porto - Colégio)"
        d("213PP050") = "Curso com Plano Próprio de Artes e Indústrias Gráficas - Via Científica"
        d("214AE025") = "Design de Produto"
        d("214CP001") = "Técnico/a de Design - Variante de Design Industrial"
        d("214CP002") = "Técnico/a de Design - Variante de Design de Equipamentos"
        ' Slashes survive normalization: this name becomes
        ' "técnicodedesign-designdeinteriores/exteriores". A matching system name must therefore
        ' keep the "/" between the two words.
        d("214CP003") = "Técnico/a de Design - Variante de Design de Interiores/Exteriores"
        d("214PP020") = "Curso com Plano Próprio de Design (Colégio de S. Gonçalo de Amarante)"
        d("214PP021") = "Curso com Plano Próprio de Design, Cerâmica e Escultura (Colégio de São Miguel de Fátima)"
        d("215007") = "Canteiro/a"
        d("215008") = "Florista"
        d("215009") = "Artesão/â Pintor/a de Azulejo"
        d("215010") = "Tecelão/Tecedeira"
        d("215011") = "Oleiro/a"
        d("215012") = "Artífice de Ferro"
        d("215013") = "Calceteiro/a"
        d("215014") = "Artífice Tanoeiro/a"
        d("215015") = "Assistente de Ourivesaria"
        d("215018") = "Técnico/a de Ourivesaria de Pratas Graúdas/Cinzelador/a"
        d("215019") = "Técnico/a de Vidro Artístico"
        d("215243") = "Bordador/a"
        d("215245") = "Artesão/ã das Artes do Metal"
        d("215246") = "Artesão/ã das Artes do Têxtil"
        d("215247") = "Pintor/a Artístico/a em Azulejo"
        d("215249") = "Técnico/a de Pintura Decorativa"
        d("215293") = "Artesão/ã das Artes e Ofícios em Madeira - Marceneiro/a Embutidor/a"
        d("215294") = "Artesão/ã das Artes e Ofícios em Madeira - Marceneiro/a Entalhador/a"
        d("215315") = "Técnico/a de Ourivesaria"
        d("215316") = "Artesão Canteiro"
        d("215317") = "Artesão de Ferro"
        d("215318") = "Formista/Moldista - Artesanato"
        d("215319") = "Tecelão de Tapeçarias"
        d("215352") = "Técnico/a de Construção de Instrumentos Musicais"
        d("215CP320") = "Técnico/a de Cantaria Artística"
        ' Parentheses, dots and the ordinal sign stay in the pattern. This name becomes
        ' "cursobásicodecantogregoriano(3.ºciclo)" and needs a system name with the same
        ' punctuation.
        d("219AE004") = "Curso Básico de Canto Gregoriano (3.º Ciclo)"
        d("219AE005") = "Curso Básico de Dança (3.º Ciclo)"
        d("219AE006") = "Curso Básico de Música (3.º Ciclo)"
        d("225020") = "Técnico/a de Museografia e Gestão do Património"
        d("225021") = "Assistente de Arqueólogo/a"
        d("225259") = "Técnico/a Especialista em Conservação e Restauro de Madeira (Escultura e Talha)"
        d("225CP261") = "Assistente de Conservação e Restauro - Conservação do Património Cultural"
        d("225CP262") = "Assistente de Conservação e Restauro - Conservação e Restauro de Azulejo, Pedra, Pintura Mural, Metais e Madeiras"
        d("225CP263") = "Assistente de Conservação e Restauro - Conservação e Restauro de Pintura"
        d("225CP265") = "Técnico/a de Recuperação do Património Edificado"
        d("322022") = "Técnico/a de Informação, Documentação e Comunicação"
        d("322CP023") = "Técnico/a de Biblioteca, Arquivo e Documentação"
        d("322PP062") = "Curso com Plano Próprio de Assessoria Jurídica e Documentação - Via Tecnológica"
        d("322PP063") = "Curso com Plano Próprio de Assessoria Jurídica e Documentação - Via Científica"
        d("341023") = "Empregado/a Comercial"
        d("341024") = "Técnico/a Comercial"
        d("341025") = "Técnico/a de Vendas"
        d("341026") = "Operador/a de Logística"
        d("341026_RFA") = "Operador/a de Armazenagem"
        d("341027") = "Técnico/a de Marketing"
        d("341028") = "Técnico/a de Vitrinismo"
        d("341029") = "Técnico/a de Logística"
        d("3411000") = "Técnico/a de Comércio"
        d("3411002") = "Técnico/a de Vendas e Marketing"
        d("341306") = "Técnico/a Especialista em Comércio Internacional"
        d("341339") = "Operador/a de Distribuição"
        d("341340") = "Técnico/a de Distribuição"
        d("341346") = "Técnico/a de Comunicação e Serviço Digital"
        d("341CP001") = "Técnico/a de Comércio"
        d("341PP002") = "Curso com Plano Próprio de Administração e Marketing (Colégio de Gaia)"
        d("342030") = "Técnico/a de Organização de Eventos"
        d("342360") = "Técnico/a de Comunicação - Marketing, Relações Públicas e Publicidade"
        d("342PP037") = "Curso com Plano Próprio de Marketing e Estratégia Empresarial - Via Tecnológica"
        d("342PP051") = "Curso com Plano Próprio de Marketing e Estratégia Empresarial - Via Científica"
        d("343031") = "Técnico/a Comercial Bancário/a"
        d("343232") = "Técnico/a Especialista em Banca e Seguros"
        d("343303") = "Técnico/a de Banca e Seguros"
        d("344032") = "Técnico/a de Contabilidade"
        d("344298") = "Técnico/a Especialista em Contabilidade e Fiscalidade"
        d("344CP001") = "Técnico/a de Contabilidade"
        d("344PP015") = "Curso com Plano Próprio de Contabilidade e Empreendedorismo (Colégio de S. Gonçalo de Amarante)"
        d("344PP016") = "Curso com Plano Próprio de Contabilidade e Gestão (Colégio de São Miguel de Fátima)"
        d("344PP017") = "Curso com Plano Próprio de Contabilidade e Gestão - Via Tecnológica"
        d("344PP018") = "Curso com Plano Próprio de Contabilidade e Gestão Empresarial (Colégio de Gaia)"
        d("344PP052") = "Curso com Plano Próprio de Contabilidade e Gestão - Via Científica"
        d("345033") = "Técnico/a de Apoio à Gestão"
        d("345CP034") = "Técnico/a de Gestão"
        d("346034") = "Assistente Administrativo/a"
        d("346034_RFA") = "Assistente Administrativo/a"
        d("346035") = "Técnico/a Administrativo/a"
        d("346036") = "Técnico/a de Secretariado"
        d("346CP001") = "Técnico/a de Secretariado"
        d("346CP037") = "Técnico/a de Administração Naval"
        d("347037") = "Técnico/a da Qualidade"
        d("347231") = "Técnico/a Especialista de Auditoria a Sistemas de Gestão"
        d("347242") = "Técnico/a de Relações Laborais"
        d("347300") = "Técnico/a Especialista em Gestão da Qualidade, Ambiente e Segurança"
        d("347PP035") = "Curso com Plano Próprio de Línguas e Relações Empresariais - Via Tecnológica"
        d("347PP053") = "Curso com Plano Próprio de Línguas e Relações Empresariais - Via Científica"
        d("481038") = "Operador/a de Informática"
        d("481038_RFA") = "Operador/a de Informática"
        d("481039") = "Técnico/a de Informática - Sistemas"
        d("481040") = "Programador/a de Informática"
        d("481041") = "Técnico/a de Informática - Instalação e Gestão de Redes"
        d("481227") = "Técnico/a Especialista em Aplicações Informáticas de Gestão"
        d("481228") = "Técnico/a Especialista em Gestão de Redes e Sistemas Informáticos"
        d("481241") = "Técnico/a Especialista em Tecnologias e Programação de Sistemas de Informação"
        d("481344") = "Técnico/a Especialista em Cibersegurança"
        d("481CP003") = "Técnico de Informática de Gestão"
        d("481CP242") = "Técnico de Gestão de Equipamentos Informáticos"
        d("481CP243") = "Técnico de Gestão e Programação de Sistemas Informáticos"
        d("481PP014") = "Curso com Plano Próprio de Consultadoria em Sistemas de Informação (Colégio de S. Gonçalo de Amarante)"
        d("481PP030") = "Curso com Plano Próprio de Informática (Colégio de São Miguel de Fátima)"
        d("481PP031") = "Curso com Plano Próprio de Informática - Via Tecnológica"
        d("481PP032") = "Curso com Plano Próprio de Informática Aplicada à Web  (Colégio de S. Gonçalo de Amarante)"
        d("481PP033") = "Curso com Plano Próprio de Informática de Gestão - Via Científica"
        d("481PP034") = "Curso com Plano Próprio de Informática e Tecnologias Multimédia (Colégio de Gaia)"
        d("481PP047") = "Curso com Plano Próprio de Tecnologias e Sistemas de Informação (Colégio de Gaia)"
        d("481PP048") = "Curso com Plano Próprio de Telecomunicações e Redes (Instituto Educativo de Souselas)"
        d("481PP054") = "Curso com Plano Próprio de Informática - Via Científica"
        d("481PP055") = "Curso com Plano Próprio de Informática de Gestão - Via Tecnológica"
        d("521042") = "Desenhador/a de Construções Mecânicas"
        d("521043") = "Operador/a de Máquinas Ferramentas"
        d("521044") = "Operador/a de Máquinas-Ferramenta CNC"
        d("521045") = "Fresador/a Mecânico/a"
        d("521046") = "Serralheiro/a Mecânico/a"
        d("521047") = "Serralheiro/a Mecânico/a de Manutenção"
        d("521048") = "Serralheiro/a de Moldes, Cunhos e Cortantes"
        d("521049") = "Serralheiro/a Civil"
        d("521049_RFA") = "Serralheiro/a Civil"
        d("521050") = "Soldador/a"
        d("521051") = "Técnico/a de Manutenção Industrial de Metalurgia e Metalomecânica"
        d("521052") = "Técnico/a de Maquinação e Programação CNC"
        d("521053") = "Técnico/a de Planeamento Industrial de Metalurgia e Metalomecânica"
        d("521054") = "Técnico/a de Desenho de Construções Mecânicas"
        d("521055") = "Técnico/a de Desenho de Moldes"
        d("521056") = "Técnico/a de Desenho de Cunhos e Cortantes"
        d("521057") = "Eletromecânico/a de Manutenção Industrial"
        d("521058") = "Operador/a de Fundição Injetada"
        d("521059") = "Operador/a de Fundição"
        d("521221") = "Técnico/a de CAD/CAM"
        d("521222") = "Técnico/a de Projeto de Moldes e Modelos - Fundição"
        d("521223") = "Técnico/a de Laboratório - Fundição"
        d("521261") = "Técnico/a de Produção Aeronáutica - Processos Especiais"
        d("521262") = "Técnico/a de Produção Aeronáutica - Maquinação CNC"
        d("521263") = "Técnico/a de Produção Aeronáutica - Produção e Transformação de Compósitos"
        d("521274") = "Técnico/a Especialista em Tecnologia Mecatrónica"
        d("521275") = "Técnico/a Especialista em Tecnologia Mecânica"
        ' This name uses an en dash, which normalization keeps. The pattern is
        ' "técnicoespecialistaemgestãodaprodução(supervisordeprodução)–indústriametalúrgicaemetal",
        ' so a system name written with a plain hyphen will not contain it.
        d("521276") = "Técnico Especialista em Gestão da Produção (Supervisor de Produção) – indústria metalúrgica e metal"
        d("521318") = "Técnico/a de Projeto Aeronáutico"
        d("521319") = "Operador de Processos Tecnológicos - Fundição"
        d("521320") = "Serralheiro de Construção de estruturas Metálicas (Serralheiro Civil)"
        d("521321") = "Serralheiro Mecânico (de Manutenção) de Moldes, Cunhos e Cortantes"
        d("521323") = "Técnico/a de Soldadura"
        d("521329") = "Técnico/a de Fabrico de Componentes de Construção Metálica"
        d("521334") = "Técnico/a Especialista em Tecnologia de Materiais - Metalurgia e Metalomecânica"
        d("521336") = "Técnico/a de Fabrico e Manutenção de Cunhos e Cortantes"
        d("521338") = "Técnico/a de Produção e Montagem de Moldes"
        d("521364") = "Técnico/a de Produção Aeronáutica - Qualidade e Controlo Industrial"
        d("521CP047") = "Técnico/a de Desenho de Construções Mecânicas - Variante de Moldes"
        d("521CP322") = "Técnico/a de Desenho de Construções Mecânicas - Variante de Modelação Gráfica de Moldes"
        d("521CP324") = "Técnico/a de Manutenção Industrial - Variante de Eletromecânica"
        d("521CP325") = "Técnico/a de Manutenção Industrial - Variante de Mecatrónica"
        d("521CP326") = "Técnico de Manutenção Industrial - Mecatrónica Automóvel"
        ' "Variante de  Programação" still loses "variante de ", because the single space after
        ' "de" matches. The extra space is then dropped by the later space removal, giving
        ' "técnicodeproduçãoemmetalomecânica-programaçãoemaquinação".
        d("521CP327") = "Técnico/a de Produção em Metalomecânica - Variante de  Programação e Maquinação"
        d("521CP329") = "Técnico/a de Produção em Metalomecânica - Variante de Controlo de Qualidade"
        d("521PP039") = "Curso com Plano Próprio de Mecânica e Design Industrial (Colégio de Gaia)"
        d("521PP041") = "Curso com Plano Próprio de Produção e Desenho Industrial de Mecânica  (Colégio de S. Gonçalo de Amarante)"
        d("522060") = "Eletricista de Instalações"
        d("522061") = "Eletromecânico/a de Eletrodomésticos"
        d("522062") = "Eletromecânico/a de Refrigeração e Climatização - Sistemas Domésticos e Comerciais"
        d("522063") = "Desenhador/a de Sistemas de Refrigeração e Climatização"
        d("522064") = "Técnico/a de Refrigeração e Climatização"
        d("522212") = "Técnico/a Instalador de Sistemas Solares Fotovoltaicos"
        d("522213") = "Técnico/a Instalador de Sistemas Eólicos"
        d("522231") = "Técnico/a Especialista em Gestão e Controlo de Energia"
        d("522237") = "Técnico/a de Eletrotecnia"
        d("522238") = "Técnico/a de Instalações Elétricas"
        d("522308") = "Eletricista de Redes"
        d("522309") = "Técnico/a de Redes Elétricas"
        d("522348") = "Técnico/a Instalador/a de Sistemas Térmicos de Energias Renováveis"
        ' Here "Variante" is followed by "Técnico/a" rather than "de", so "variante de " is not
        ' removed. Both "técnico/a" occurrences do become "técnico", since Replace acts on every
        ' occurrence. The pattern is
        ' "técnicodeenergiasrenováveis-variantetécnicoinstaladordesistemasolarestérmicosefoto".
        d("522CP001") = "Técnico/a de Energias Renováveis - Variante Técnico/a Instalador de Sistema Solares Térmicos e Foto"
        d("522CP002") = "Técnico/a de Instalações Elétricas"
        d("522CP003") = "Técnico/a de Eletrotecnia"
        d("522CP005") = "Técnico/a de Energias Renováveis - Variante de Instalador de Sistemas Solares Térmicos e Fotovoltaicos"
        d("522CP051") = "Técnico/a de Gás"
        d("522CP067") = "Técnico/a de Energias Renováveis - Variante de Instalador de Sistemas Eólicos"
        d("522CP310") = "Técnico/a de Eletricidade Naval"
        d("522PP029") = "Curso com Plano Próprio de Energias Renováveis (Salesianos do Porto - Colégio)"
        d("523069") = "Operador/a de Eletrónica/Industrial e Equipamentos"
        d("523070") = "Operador/a de Eletrónica/Telecomunicações"
        d("523071") = "Instalador/a - Reparador/a de Áudio, Rádio, TV e Vídeo"
        d("523072") = "Operador/a de Eletrónica/Domótica"
        d("523073") = "Operador/a de Eletrónica/Instrumentação, Controlo e Telemanutenção"
        d("523074") = "Operador/a de Eletrónica/Computadores"
        d("523075") = "Instalador/a - Reparador/a de Computadores"
        d("523077") = "Técnico/a de Eletrónica e Telecomunicações"
        d("523079") = "Técnico/a de Eletrónica, Áudio, Vídeo e TV"
        d("523080") = "Técnico/a de Eletrónica, Automação e Computadores"
        d("523229") = "Técnico/a Especialista em Automação, Robótica e Controlo Industrial"
        d("523267") = "Técnico/a de Mecatrónica"
        d("523268") = "Técnico/a de Eletrónica, Automação e Comando"
        d("523269") = "Técnico/a de Eletrónica, Automação e Instrumentação"
        d("523270") = "Técnico/a de Eletrónica Médica"
        d("523273") = "Técnico/a Especialista em Telecomunicações e Redes"
        d("523274") = "Operador de Eletrónica"
        d("523328") = "Técnico/a Especialista em Gestão para a Indústria – Processos e Sistemas Mecatrónicos"
        d("523358") = "Técnico/a de Relojoaria"
        d("523CP001") = "Técnico/a de Eletrónica, Automação e Computadores"
        d("523CP002") = "Técnico/a de Mecatrónica"
        d("523CP003") = "Técnico/a de Eletrónica e Telecomunicações"
        d("523PP025") = "Curso com Plano Próprio de Eletrónica e Telecomunicações - Via Tecnológica"
        d("523PP026") = "Curso com Plano Próprio de Eletrónica Industrial e Automação (Colégio de Gaia)"
        d("523PP027") = "Curso com Plano Próprio de Eletrónica, Telecomunicações e Computadores (Colégio de Gaia)"
        d("523PP028") = "Curso com Plano Próprio de Eletrotecnia e Automação Industrial - Via Tecnológica"
        d("523PP045") = "Curso com Plano Próprio de Tecnologias da Saúde (Colégio de Gaia)"
        d("523PP056") = "Curso com Plano Próprio de Eletrónica e Telecomunicações - Via Científica"
        d("523PP057") = "Curso com Plano Próprio de Eletrotecnia e Automação Industrial - Via Científica"
        d("524082") = "Técnico/a de Análise Laboratorial"
        d("524210") = "Técnico/a de Química Industrial"
        d("524CP001") = "Técnico/a de Análise Laboratorial"
        d("524PP003") = "Curso com Plano Próprio de Análises Químico-Biológicas (Colégio de Gaia)"
        d("524PP009") = "Curso com Plano Próprio de Biotecnologia - Via Tecnológica"
        d("524PP010") = "Curso com Plano Próprio de Biotecnologia Aplicada (Colégio de S. Gonçalo de Amarante)"
        d("524PP043") = "Curso com Plano Próprio de Química Industrial e Laboratorial (Colégio de S. Gonçalo de Amarante)"
        d("524PP058") = "Curso com Plano Próprio de Biotecnologia - Via Científica"
        d("525083") = "Mecânico/a de Automóveis Ligeiros"
        d("525083_RFA") = "Mecânico/a de Automóveis Ligeiros"
        d("525084") = "Reparador/a de Carroçarias de Automóveis Ligeiros"
        d("525084_RFA") = "Reparador/a de Carroçarias de Automóveis Ligeiros"
        d("525085") = "Eletricista de Automóveis"
        d("525086") = "Pintor/a de Veículos"
        d("525086_RFA") = "Pintor/a de Veículos"
        d("525087") = "Mecânico/a de Automóveis Pesados de Passageiros e de Mercadorias"
        d("525088") = "Reparador/a de Motociclos"
        d("525089") = "Técnico/a de Mecatrónica Automóvel"
        d("525090") = "Mecânico/a de Serviços Rápidos"
        d("525090_RFA") = "Mecânico/a de Serviços Rápidos"
        d("525091") = "Técnico/a de Aprovisionamento e Venda de Peças"
        d("525092") = "Técnico/a de Receção/Orçamentação de Oficina"
        d("525093") = "Técnico/a de Produção Automóvel"
        d("525094") = "Técnico/a de Construção Naval/Embarcações de Recreio"
        d("525127") = "Operador/a de Construção e Reparação Naval"
        d("525260") = "Técnico/a de Produção Aeronáutica - Montagem de Estruturas"
        d("525297") = "Mecânico/a de Equipamentos de Movimentação de Terras"
        d("525299") = "Técnico/a Especialista em Mecatrónica Automóvel, Planeamento e Controlo de Processos"
        d("525327") = "Técnico/a de Reparação e Pintura de Carroçarias"
        d("525365") = "Mecânico/a de Aeronaves e de material de Voo"
        d("525CP002") = "Técnico de Manutenção Industrial - Variante Mecatrónica"
        d("525CP301") = "Técnico/a de Manutenção Industrial - Variante de Manutenção de Aeronaves"
        d("525CP302") = "Técnico/a de Mecânica Naval"
        d("525PP038") = "Curso com Plano Próprio de Mecânica de Automóvel (Colégio de S. Gonçalo de Amarante)"
        d("541096") = "Operador/a de Preparação e Transformação de Produtos Cárneos"
        d("541097") = "Técnico/a de Controlo de Qualidade Alimentar"
        d("541098") = "Operador/a de Transformação do Pescado"
        d("541099") = "Pasteleiro/a - Padeiro/a"
        d("541099_RFA") = "Pasteleiro/a Padeiro/a"
        d("541354") = "Técnico/a de Indústrias Alimentares"
        d("541CP118") = "Técnico/a de Viticultura e Enologia"
        d("541CP220") = "Técnico/a de Processamento e Controlo de Qualidade Alimentar"
        d("541PP046") = "Curso com Plano Próprio de Tecnologias e Segurança Alimentar (Colégio de Gaia)"
        d("542100") = "Costureiro/a Modista"
        d("542100_RFA") = "Costureiro/a Modista"
        d("542101") = "Costureiro/a Industrial de Tecidos"
        d("542102") = "Costureiro/a Industrial de Malhas"
        d("542103") = "Técnico/a de Desenho de Vestuário"
        d("542107") = "Técnico/a de Design de Moda"
        d("542108") = "Técnico/a de Enobrecimento Têxtil"
        d("542109") = "Técnico/a de Tecelagem"
        d("542110") = "Técnico/a de Malhas - Máquinas Retas"
        d("542111") = "Operador/a de Tricotagem"
        d("542112") = "Operador/a de Tecelagem"
        d("542113") = "Operador/a de Fiação"
        d("542114") = "Operador/a de Tinturaria"
        d("542115") = "Modelista de Vestuário"
        d("542116") = "Operador/a de Fabrico de Calçado e Componentes"
        d("542117") = "Operador/a de Fabrico de Marroquinaria"
        d("542120") = "Técnico/a de Gestão da Produção de Calçado e de Marroquinaria"
        d("542122") = "Técnico/a de Manutenção de Máquinas de Calçado e de Marroquinaria"
        d("542253") = "Técnico/a Especialista em Design Têxtil para Tecelagem"
        d("542254") = "Técnico/a Especialista em Design Têxtil para Malhas"
        d("542255") = "Técnico/a Especialista em Design Têxtil para Estamparia"
        d("542256") = "Técnico/a de Máquinas de Confeção"
        d("542258") = "Técnico/a Especialista em Design de Calçado"
        d("542265") = "Técnico/a de Fabrico Manual de Calçado"
        d("542266") = "Alfaiate"
        d("542285") = "Técnico/a Especialista em Processos de Coloração e Acabamentos Têxteis"
        d("542290") = "Técnico/a Especialista em Industrialização de Produto Moda"
        d("542291") = "Técnico/a Especialista em Comércio Moda"
        d("542292") = "Técnico/a Especialista em Têxteis Técnicos e Funcionais"
        d("542316") = "Operador/a de Fabrico de Calçado"
        d("542317") = "Técnico/a de Modelação de Calçado"
        d("542318") = "Operador de Máquinas de Fiação"
        d("542319") = "Operador de Aparelhos de Tinturaria"
        d("542320") = "Operador de Máquinas de Tricotagem"
        d("542345") = "Técnico/a Especialista em Gestão do Processo Têxtil"
        d("542CP062") = "Técnico/a de Desenho de Calçado e Marroquinaria"
        d("542CP063") = "Técnico/a de Gestão de Produção Têxtil e Vestuário"
        d("542CP066") = "Técnico/a de Tinturaria, Estamparia e Acabamento"
        d("542CP323") = "Técnico/a de Coordenação e Produção de Moda"
        d("542CP326") = "Técnico/a de Qualidade - Calçado e Marroquinaria"
        d("543123") = "Carpinteiro/a / Carpinteiro/a de Limpos"
        d("543123_RFA") = "Carpinteiro/a de Limpos"
        d("543124") = "Marceneiro/a"
        d("543125") = "Operador/a de Acabamentos de Madeira e Mobiliário"
        d("543125_RFA") = "Operador/a de Acabamentos de Madeira e Mobiliário"
        d("543126") = "Operador/a de Máquinas de Segunda Transformação da Madeira"
        d("543128") = "Técnico/a de Desenho de Mobiliário e Construções em Madeira"
        d("543129") = "Técnico/a de Transformação de Polímeros/Processos de Produção"
        d("543130") = "Pintor/a / Decorador/a"
        d("543131") = "Técnico/a de Pintura Cerâmica"
        d("543132") = "Técnico/a de Cerâmica Criativa"
        d("543133") = "Formista/Moldista"
        d("543134") = "Técnico/a de Modelação Cerâmica"
        d("543135") = "Operador/a de Cerâmica"
        d("543136") = "Técnico/a de Cerâmica"
        d("543137") = "Técnico/a de Laboratório Cerâmico"
        d("543215") = "Preparador/a de Cortiça"
        d("543216") = "Operador/a de Transformação de Cortiça"
        d("543217") = "Operador/a de Granulação e Aglomeração de Cortiça"
        d("543218") = "Técnico/a de Gestão da Produção da Indústria da Cortiça"
        d("543271") = "Vidreiro/a"
        d("543272") = "Operador/a de Máquinas de Produção de Artigos em Vidro"
        d("543295_RFA") = "Estofador/a"
        d("543299") = "Técnico/a de Vidro"
        d("543301") = "Técnico/a de Acabamento de Madeira e Mobiliário"
        d("543302") = "Técnico/a de Programação e Operação em Máquinas de Transformação da Madeira"
        d("543305") = "Técnico/a Especialista em Ofícios de Arte - Cerâmica e Vidro"
        d("543306") = "Operador/a de Máquinas de Transformação da Madeira"
        d("543307") = "Operador/a Cerâmico/a"
        d("543308") = "Operador/a de Construção e Reparação Naval"
        d("543326") = "Técnico/a de Gestão da Produção em Madeira e Mobiliário"
        d("543332") = "Técnico/a de Preparação de Cortiça"
        d("543333") = "Técnico/a Industrial de Rolhas de Cortiça"
        ' The two spaces between "Variante" and "de" stop "variante de " from matching, because
        ' spaces are removed only after that replacement. The pattern keeps the word:
        ' "técnicodetransformaçãodepolímeros-variantedecontroledaqualidade".
        d("543CP059") = "Técnico/a de Transformação de Polímeros - Variante  de Controle da Qualidade"
        d("543CP061") = "Técnico de Cerâmica Artística"
        d("543CP311") = "Técnico/a de Transformação de Polímeros - Variante de Processos de Produção"
        d("544138") = "Operador/a Mineiro/a"
        d("544139") = "Operador/a de Salinas Tradicionais"
        d("544284") = "Técnico/a Especialista em Produção Industrial de Rochas Ornamentais e Industriais"
        d("544CP285") = "Técnico/a de Pedreiras"
        d("581AE023") = "Desenho de Arquitectura"
        d("581CP052") = "Técnico/a de Cartografia - Cartógrafo"
        d("581CP054") = "Técnico/a de Cartografia - Variante de Fotogrametrista"
        d("581CP055") = "Topógrafo-Geómetra"
        d("581CP089") = "Técnico de Sistemas de Informação Geográfica"
        d("582141") = "Pedreiro/a"
        d("582142") = "Ladrilhador/a / Azulejador/a"
        d("582143") = "Pintor/a de Construção Civil"
        d("582144") = "Técnico/a de Topografia"
        d("582145") = "Técnico/a de Medições e Orçamentos"
        d("582146") = "Técnico/a de Desenho da Construção Civil"
        d("582147") = "Operador/a de CAD - Construção Civil"
        d("582148") = "Canalizador/a"
        d("582150") = "Técnico/a de Obra/Condutor/a de Obra"
        d("582151") = "Condutor/a / Manobrador/a de Equipamento de Movimentação de Terras"
        d("582233") = "Técnico/a Especialista em Condução de Obra"
        d("582296") = "Técnico/a de Ensaios da Construção Civil e Obras Públicas"
        d("582304") = "Técnico/a Especialista em Reabilitação Energética e Conservação de Infraestruturas - Edificações"
        d("582324") = "Condutor/a/Manobrador/a de Equipamentos de Elevação"
        d("582CP005") = "Técnico/a de Construção Civil - Variante de Desenho de Construção Civil"
        d("582CP006") = "Técnico/a de Construção Civil - Variante de  Medições e Orçamentos"
        d("582CP007") = "Técnico/a de Construção Civil - Variante de Topografia"
        d("582CP064") = "Técnico/a de Construção Civil - Variante de Condução de Obra - Construção Tradicional Ecoambiental"
        d("582CP326") = "Técnico/a de Construção Civil - Variante de Condução de Obra - Infraestruturas Urbanas"
        d("582CP330") = "Técnico/a de Construção Civil - Variante de Condução de Obra - Edifícios"
        d("582PP019") = "Curso com Plano Próprio de Desenhador de Projetos-Arquitetura e Engenharia (Colégio de Gaia)"
        d("621152") = "Operador/a de Pecuária - Bovinicultura"
        d("621153") = "Operador/a de Pecuária - Pequenos Ruminantes"
        d("621154") = "Operador/a de Pecuária - Suinicultura, Avicultura e Cunicultura"
        d("621155") = "Operador/a de Máquinas Agrícolas"
        d("621156") = "Tratador/a de Animais em Cativeiro"
        d("621157") = "Tratador/a / Desbastador/a de Equinos"
        d("621157_RFA") = "Tratador/a/Desbastador/a de Equinos"
        d("621158") = "Técnico/a de Construção Civil - Variante de Condução de Obra - Edifícios"
        ' "621224" and "621224_RFA" differ only in en dash versus hyphen. The dash survives
        ' normalization, so the two codes give distinct patterns and may match different courses,
        ' or only one of them may match.
        d("621224") = "Operador/a Agrícola – Horticultura/Fruticultura"
        d("621224_RFA") = "Operador/a Agrícola - Horticultura/Fruticultura"
        d("621225") = "Operador/a Agrícola – Fruticultura/Viticultura"
        d("621226") = "Operador/a Agrícola - Horticultura/Fruticultura Biológicas"
        d("621248") = "Operador/a Apícola"
        d("621277") = "Operador/a Agrícola"
        d("621283") = "Operador/a de Pecuária"
        d("621312") = "Técnico/a de Produção Agropecuária"
        d("621313") = "Técnico/a Vitivinícola"
        d("621314") = "Operador/a de Pecuária/Bonivicultura/Pequenos Ruminantes"
        d("621330") = "Técnico/a de Gestão Equina"
        d("621369") = "Técnico/a Apícola"
        d("621CP001") = "Técnico/a de Produção Agrária - Variante de Técnico/a de Produção Animal"
        d("621CP002") = "Técnico/a de Produção Agrária - Variante de Técnico/a de Produção Vegetal"
        d("621CP003") = "Técnico/a de Gestão Equina"

        d("622161") = "Operador/a de Jardinagem"
        d("622161_RFA") = "Operador/a de Jardinagem"
        d("622162") = "Operador/a de Manutenção em Campos de Golfe (Golf Keeper)"
        d("622163") = "Técnico/a de Jardinagem e Espaços Verdes"
        d("622CP001") = "Técnico/a de Jardinagem e Espaços Verdes"
        d("623164") = "Operador/a Florestal"
        d("623165") = "Técnico/a de Gestão Cinegética"
        d("623166") = "Técnico/a de Recursos Florestais e Ambientais"
        d("623211") = "Motosserrista"
        d("623239") = "Sapador/a Florestal"
        d("623314") = "Técnico/a de Máquinas Florestais"
        d("624167") = "Ajudante de Maquinista"
        d("624169") = "Operador/a Aquícola"
        d("624171") = "Marinheiro/a Pescador/a"
        d("624220") = "Técnico/a de Aquicultura"
        d("724310") = "Técnico/a Assistente Dentário"
        d("724CP060") = "Técnico/a Auxiliar Protésico - Variante de Prótese Dentária"
        d("725209") = "Técnico/a de Ótica Ocular"
        d("725CP210") = "Técnico/a Auxiliar Protésico - Variante de Prótese Auditiva"
        d("725CP211") = "Técnico/a Auxiliar Protésico - Variante de Prótese Maxilo-Facial"
        d("725CP212") = "Técnico/a Auxiliar Protésico - Variante de Prótese Orbitocraneal"
        d("725CP213") = "Técnico/a Auxiliar Protésico - Variante de Prótese Ortopédica"
        ' This name begins with "Tè" with a grave accent, so the "técnico/a" replacement does not
        ' apply. The pattern is "tècnico/aauxiliardefarmácia", and only a system name with that
        ' same spelling, including "/a", will contain it.
        d("727366") = "Tècnico/a Auxiliar de Farmácia"
        d("729173") = "Técnico/a de Termalismo"
        d("729199") = "Operador/a de Hidrobalneoterapia"
        d("729281") = "Técnico/a Auxiliar de Saúde"
        d("729CP001") = "Técnico/a Auxiliar de Saúde"
        d("761174") = "Acompanhante de Crianças"
        d("761175") = "Técnico/a de Ação Educativa"
        d("761337") = "Técnico/a de Juventude"
        d("761361") = "Cuidador/a de Crianças e Jovens"
        d("761CP177") = "Técnico/a de Apoio à Infância"
        d("761PP024") = "Curso com Plano Próprio de Educação Social (Escola de Formação Social Rural - Lamego e Escola Monsenhor José Galamba de Oliveira)"
        d("762176") = "Animador/a Sociocultural"
        d("762190") = "Assistente Familiar e de Apoio à Comunidade"
        d("762190_RFA") = "Assistente Familiar e de Apoio à Comunidade"
        d("762191") = "Agente em Geriatria"
        d("762191_RFA") = "Agente em Geriatria"
        d("762319") = "Técnico/a de Apoio Familiar e de Apoio à Comunidade"
        d("762335") = "Técnico/a de Geriatria"
        d("762CP001") = "Animador/a Sociocultural"
        d("762CP321") = "Técnico/a de Apoio Psicossocial"
        d("762PP001") = "Curso com Plano Próprio de Ação Social (Colégio de São Miguel de Fátima)"
        d("762PP006") = "Curso com Plano Próprio de Animação Sociocultural (Colégio de S. Gonçalo de Amarante)"
        d("8111005") = "Técnico/a de Andares"
        d("8111006") = "Técnico/a de Receção Hoteleira"
        d("811177") = "Cozinheiro/a"
        d("811177_RFA") = "Cozinheiro/a"
        d("811178") = "Empregado/a de Mesa"
        d("811178_RFA") = "Empregado/a de Mesa"
        d("811179") = "Empregado/a de Bar (Barman/Barmaid)"
        d("811180") = "Empregado/a de Andares"
        d("811180_RFA") = "Empregado/a de Andares"
        d("811181") = "Operador/a de Manutenção Hoteleira"
        d("811182") = "Rececionista de Hotel"
        d("811183") = "Técnico/a de Cozinha/Pastelaria"
        d("811184") = "Técnico/a de Restaurante/Bar"
        d("811286") = "Técnico/a Especialista em Gestão Hoteleira de Restauração e Bebidas"
        d("811287") = "Técnico/a Especialista em Gestão e Produção de Cozinha"
        d("811288") = "Técnico/a Especialista em Gestão e Produção de Pastelaria"
        d("811289") = "Técnico/a Especialista em Gestão Hoteleira e Alojamento"
        d("811311") = "Empregado/a de Restaurante/Bar"
        d("811347") = "Técnico/a de Pastelaria/Padaria"
        d("811CP002") = "Técnico/a de Restauração - Variante de Técnico/a de Cozinha-Pastelaria"
        d("811CP003") = "Técnico/a de Restauração - Variante de Técnico/a de Restaurante-Bar"
        d("811CP313") = "Técnico/a de Receção"
        d("811PP036") = "Curso com Plano Próprio de Manutenção e Decoração Hoteleira (Casa Pia de Lisboa)"
        d("8121009") = "Técnico/a de Operações Turísticas"
        d("8121010") = "Técnico/a em Animação de Turismo"
        d("812185") = "Técnico/a de Informação e Animação Turística"
        d("812186") = "Acompanhante de Turismo Equestre"
        d("812187") = "Técnico/a de Agências de Viagens e Transportes"
        d("812188") = "Técnico/a de Turismo Ambiental e Rural"
        d("812234") = "Técnico/a Especialista de Turismo Ambiental"
        d("812235") = "Técnico/a Especialista de Gestão de Turismo"
        d("812236") = "Técnico/a Especialista de Animação em Turismo de Saúde e Bem-estar"
        d("812307") = "Técnico/a Especialista em Turismo de Ar Livre"
        d("812355") = "Técnico/a Especialista em Turismo Cultural e do Património"
        d("812CP002") = "Técnico/a de Turismo Ambiental e Rural"
        d("812CP308") = "Técnico/a de Turismo"
        d("812PP040") = "Curso com Plano Próprio de Património e Turismo - Via Tecnológica"
        d("812PP049") = "Curso com Plano Próprio de Turismo Cultural e Recreativo (Colégio de S. Gonçalo de Amarante)"
        d("812PP059") = "Curso com Plano Próprio de Património e Turismo - Via Científica"
        d("813189") = "Técnico/a de Apoio à Gestão Desportiva"
        d("813325") = "Técnico/a Especialista em Exercício Físico"
        d("813353") = "Técnico/a de Desporto"
        d("813CP001") = "Técnico/a de Apoio à Gestão Desportiva"
        d("813PP004") = "Curso com Plano Próprio de Animação e Gestão Desportiva (Colégio de Gaia)"
        d("813PP005") = "Curso com Plano Próprio de Animação Sócio Desportiva - Via Tecnológica"
        d("813PP008") = "Curso com Plano Próprio de Atividade Física e Desporto Adaptados (Colégio de São Miguel de Fátima)"
        d("813PP022") = "Curso com Plano Próprio de Desporto e Dinamização da Atividade Física (Didáxis)"
        d("813PP023") = "Curso com Plano Próprio de Desporto e Dinamização da Atividade Física (Colégio de S. Gonçalo de Amarante)"
        d("813PP060") = "Curso com Plano Próprio de Animação Sócio Desportiva - Via Científica"
        d("814250") = "Técnico/a de Serviços Funerários"
        d("814251") = "Agente Funerário"
        d("815192") = "Manicura-Pedicura"
        d("815193") = "Massagista de Estética"
        d("815195") = "Cabeleireiro/a de Senhora"
        d("815196") = "Cabeleireiro/a de Homem"
        d("815197") = "Cabeleireiro/a Unissexo"
        d("815198") = "Esteticista"
        d("815342") = "Assistente de Cuidados de Beleza"
        d("815343") = "Técnico/a de Massagem de Estética e Bem-Estar"
        d("815367") = "Assistente de Cabeleireiro/a"
        d("815368") = "Cabeleireiro/a"
        d("815PP011") = "Curso com Plano Próprio de Cabeleireiro e Assessoria de Imagem (Instituto Educativo de Souselas)"
        d("840252") = "Técnico/a de Transportes"
        d("840278") = "Maquinista Marítimo/a"
        d("840279") = "Marinheiro/a"
        d("840341") = "Técnico/a de Tráfego de Assistência em Escala"
        d("840CP280") = "Contramestre (Marinha Mercante)"
        d("850201") = "Operador/a de Estações de Tratamento de Águas (ETA)"
        d("850202") = "Operador/a de Estações de Tratamento de Águas Residuais (ETAR)"
        d("850203") = "Operador/a de Sistemas de Tratamento de Resíduos Sólidos"
        d("850320") = "Operador/a de Sistemas de Tratamento de Águas"
        d("850321") = "Operador/a de Sistemas de Gestão de Resíduos Sólidos"
        d("850322") = "Técnico/a de Sistemas de Tratamento de Águas"
        d("850357") = "Técnico/a de Gestão do Ambiente"
        d("850CP001") = "Técnico/a de Gestão do Ambiente"
        d("850PP044") = "Curso com Plano Próprio de Química, Ambiente e Qualidade - Via Tecnológica"
        d("850PP061") = "Curso com Plano Próprio de Química, Ambiente e Qualidade - Via Científica"
        d("861205") = "Bombeiro/a - N2"
        d("861206") = "Tripulante de Ambulâncias de Socorro"
        d("861264") = "Técnico/a de Proteção Civil"
        d("861280") = "Técnico/a de Socorros e Emergências de Aeródromo"
        d("861363") = "Bombeiro/a"
        d("861CP002") = "Técnico/a de Apoio à Infância"
        d("861CP282") = "Técnico/a de Segurança e Salvamento em Meio Aquático"
        d("862208") = "Técnico/a de Segurança e Higiene do Trabalho"
        d("862CP053") = "Técnico/a de Higiene e Segurança do Trabalho e Ambiente"
        ' "e/ou" keeps its slash, so the pattern is "iniciaçõesemmúsicae/ouemdança".
        d("A01001") = "Iniciações em Música e/ou em Dança"
        ' The repeated assignments to "CBCG", "CBD" and "CBM" collapse to one entry each. These
        ' short names are broad patterns. "CBM" gives "cursobásicodemúsica", which is contained in
        ' any system name that begins that way with a cycle suffix appended, so the earliest such
        ' course in the list is returned.
        d("CBCG") = "Curso Básico de Canto Gregoriano"
        d("CBCG") = "Curso Básico de Canto Gregoriano"
        d("CBD") = "Curso Básico de Dança"
        d("CBD") = "Curso Básico de Dança"
        d("CBM") = "Curso Básico de Música"
        d("CBM") = "Curso Básico de Música"
        d("CCA") = "Curso de Comunicação Audiovisual"
        d("CDC") = "Curso de Design de Comunicação"
        d("CDP") = "Curso de Design de Produto"
        d("CPA") = "Curso de Produção Artística"
        d("CSC") = "Curso Secundário de Canto"
        d("CSCG") = "Curso Secundário de Canto Gregoriano"
        d("CSD") = "Curso Secundário de Dança"
        ' "Variante Composição" has no "de", so "variante" stays in the pattern:
        ' "cursosecundáriodemúsica-variantecomposição".
        d("CSMVC") = "Curso Secundário de Música - Variante Composição"
        d("CSMVI") = "Curso Secundário de Música - Variante Instrumento"
        d("CSMVM") = "Curso Secundário de Música - Variante Formação Musical"
        ' Upper-case keys like "ID" and "IM" are found only when the code is passed in upper case,
        ' since keys compare case-sensitively.
        d("ID") = "Iniciações em Dança"
        d("IM") = "Iniciações em Música"

        ' The caller receives the complete table; the lookup methods only read it and never add or
        ' remove entries.
        Return d
    End Function

End Class
End Namespace
