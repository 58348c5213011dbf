' Holds school tax identification numbers (NIFs) as strings, so other code can spot special-case
' schools by comparing a school's NIF against these members. Most members up to
' AETondelaCandidoFigueiredo are Public Const values. Those from the "Escolas do grupo" region on
' are Shared auto-properties: each starts with the value shown, but any code can assign a new one
' at runtime. A few members take their value from others: NorbeTia, ColegioAmorDeus,
' EscolaPortuguesaMocambique and MunicipioCasteloBranco. Some pairs of names hold the same string,
' so a comparison against either name also matches the other school.
Option Strict On
Option Explicit On

''' <summary>
''' NIFs de escolas "especiais"
''' </summary>
Partial Public Class NIFs

#Region " Escolas 'extintas' "

    ''' <summary>
    ''' Const strings are copied into calling code when that code compiles, so a changed value here
    ''' only reaches code that is rebuilt. Comparisons against them are plain text and must match
    ''' exactly, character for character.
    ''' </summary>
    Public Const ColegioTerrasSantaMaria As String = "503378186"
    Public Const Descobertas As String = "500828628"

#End Region

    Public Const ProfiGaia As String = "504515250"

    ''' <summary>
    ''' Usado para o calculo de vencimentos
    ''' </summary>
    Public Const FundacaoCEBI As String = "503738506"
    Public Const ColegioNossaSenhoraAlto As String = "500746591"
    ''' <summary>
    ''' EscolaPortuguesaMocambique further down starts from this constant, so both names give the
    ''' same NIF unless that property is reassigned.
    ''' </summary>
    Public Const Mozambique As String = "600063500"
    Public Const EscolaPortuguesaSaoTome As String = "600087000"
    Public Const EscolaPortuguesaLubango As String = "501815724"
    Public Const Alcanena As String = "600077110"
    Public Const AECristelo As String = "600078183"

    Public Const Cacilhas As String = "600025438"

    Public Const ColegioClaret As String = "591000865"
    Public Const Vilaverde As String = "600023826"


    ''' <summary>
    ''' Usado para fazer exportação de salas
    ''' </summary>
    Public Const ColegioNossaSenhoraLourdes As String = "500071667"

    Public Const AlbufeiraPoente As String = "600068404"

    Public Const ESCamoes As String = "600020282"

    Public Const TimorLeste As String = "600084035"

    Public Const AssociacaoEPRAMI As String = "504853198"

    Public Const BairroPadreCruz As String = "600079082"


    Public Const ColegioJaoPauloII As String = "508357780"

    Public Const AmatoLusitano As String = "600075567"

    Public Const VouzelaECampia As String = "600077330"

    Public Const AEMichelGiacometti As String = "600074641"

    ''' <summary>
    ''' Licenciada pelo IEFP (Instituto de Emprego e Formação Profissional)
    ''' </summary>
    Public Const EscolaProfissionalSintra As String = "504581392"

#Region " Colégios de Caldas "
    ''' <summary>
    ''' The three Caldas entities have distinct NIFs and nothing here combines them. A check meant
    ''' for the whole group has to compare against each of the three.
    ''' </summary>
    Public Const ColegioCaldinhas_InstEducPadreAfonsoLuisierInstNunAlvres As String = "506625435"

    Public Const ColegioCaldinhas_InstFormacaoProfAlbinoSousaCruzOficina As String = "506625451"

    Public Const ColegioCaldinhas_AssociacaoProInfanciaNunoAlvares As String = "500988706"

#End Region

    ''' <summary>
    ''' Holds the same string as ColegioNossaSenhoraDaPaz in the Viseu region, so an equality check
    ''' against either one also matches the other.
    ''' </summary>
    Public Const ColegioSardao As String = "500731179"
    Public Const ColegioManuelBernardes As String = "501953019"
    Public Const ExternatoDaLuz As String = "500224250"
    ''' <summary>
    ''' Nothing in the class checks or normalises the values. This one has ten characters while most
    ''' have nine, so treat the values as opaque text.
    ''' </summary>
    Public Const GuBorgesAngola As String = "5000822213"
    Public Const GilPaes As String = "600072479"
    Public Const AzevedoNeves As String = "600081630"

    Public Const CamiloCasteloBrancoAngola As String = "5417331058"

    Public Const AgrupamentoEscolasPacoDeArcos As String = "600079554"
    Public Const SecundariaAmarante As String = "600068480"

    Public Const ColegioEducArteAngola As String = "5417187526"
    Public Const Nisa As String = "600081540"
    Public Const SecundariaFonsecaBenevides As String = "600027821"
    Public Const AECorgaDoLobao As String = "600081443"
    Public Const AEMeda As String = "600081826"
    ''' <summary>
    ''' Lisboa
    ''' </summary>
    Public Const ESDrJoseAfonso As String = "600020312"

#Region " Brivoza - Agrupamentos "
    ''' <summary>
    ''' Eleven constants share the Brivoza_ prefix, but no list or collection holds them. Code that
    ''' must recognise the whole group has to name each one, and a new school added here is not
    ''' picked up automatically.
    ''' </summary>
    Public Const Brivoza_Alapraia As String = "600074617"
    Public Const Brivoza_Alcabideche As String = "600074960"
    Public Const Brivoza_Alvide As String = "600083217"
    Public Const Brivoza_Carcavelos As String = "600083381"
    Public Const Brivoza_AEBrivoza As String = "600074676"
    Public Const Brivoza_Cidadela As String = "600085031"
    Public Const Brivoza_FreiGoncaloAzevedo As String = "600082768"
    Public Const Brivoza_IbnMucana As String = "600074366"
    Public Const Brivoza_MatildeRosaAraujo As String = "600074951"
    Public Const Brivoza_AEParede As String = "600085325"
    Public Const Brivoza_SaoJoaoEstoril As String = "600074692"
#End Region

    Public Const ColegioModerno As String = "500066671"
    Public Const ColegioBissayaBarreto As String = "500833443"

    Public Const ExternatoFlorCampo As String = "501354700"
    Public Const EscolaPortuguesaLuanda As String = "600087611"
    Public Const AgrupamentoEscolasCarregalDoSal As String = "600076180"
    Public Const AgrupamentoEscolasEcaQueiros As String = "600084060"
    Public Const Gulbenkian As String = "600041247"
    Public Const AEProfessorReynaldoDosSantos As String = "600079430"
    Public Const AEEduardoGageiro As String = "600079767"
    Public Const ColegioBomSucesso As String = "503136786"

    Public Const ColegioLetrasECores As String = "5417120529"
    Public Const IPTL As String = "511275803"

#Region " Norvavo "
    ''' <summary>
    ''' Besides the Norvavo_ constants, this region also holds three without the prefix. Regions
    ''' only group the source and have no effect at runtime.
    ''' </summary>
    Public Const Norvavo_CarnaxideCamiloCasteloBranco As String = "600079740"
    Public Const ConservatorioSilvaMarques As String = "501131540"
    Public Const ColegioInternacionalLusiadas As String = "400776822"
    Public Const EscolaPortuguesaMacau As String = "504152947"
    Public Const Norvavo_SaoBruno As String = "600079880"
    Public Const Norvavo_QuintaMarques As String = "600036740"
    Public Const Norvavo_SantaCatarina As String = "600083772"
    Public Const Norvavo_LindaVelhaQueijas As String = "600085279"
    Public Const Norvavo_Miraflores As String = "600079660"
    Public Const Norvavo_CondeNorvavo As String = "600079732"
    Public Const Norvavo_CarnaxidePortela As String = "600080161"
#End Region

#Region " Novas escolas 9 de Abril 2014, Gaia "
    Public Const AEJoaoDeDeus As String = "600085350"
    Public Const AEOliveiraJunior As String = "600083489"
    Public Const AEOliveiraHospital As String = "600086089"
    Public Const AEGaiaNascente As String = "600085414"
#End Region

#Region " Faro "
    Public Const EscolaProfissionalSico As String = "504600109"
#End Region

#Region " Viseu "
    ''' <summary>
    ''' Same string as ColegioSardao, so code that compares NIFs cannot tell these two schools
    ''' apart.
    ''' </summary>
    Public Const ColegioNossaSenhoraDaPaz As String = "500731179"
#End Region

    Public Const EscolaSecundarioPalmela As String = "600006280"

    Public Const EscolaProfissionalSetubal As String = "508958393"

    Public Const ACEEscoladeArtes As String = "502416882"

    Public Const EPBB As String = "502424451"

    Public Const EscolaPortuguesaCaboVerde As String = "600086984"

    Public Const AETondelaCandidoFigueiredo As String = "600075842"

#Region " Escolas do grupo "
    ''' <summary>
    ''' From here on the members are Shared auto-properties. Each has a backing field set to the
    ''' value shown when the class is first used. Any assignment replaces it for every later read in
    ''' the process, and constants cannot be changed that way.
    ''' </summary>
    Public Shared Property AgrupamentoDeEscolasDeRioTintoN3 As String = "600085627"
    Public Shared Property EscolaProfissionalMetropolitana As String = "502741481"
    ''' <summary>The school whose old articulated artistic courses CursoArtisticoHelper keeps: the Metropolitana school.</summary>
    Public Shared ReadOnly Property NorbeTia As String
        Get
            ' Reads EscolaProfissionalMetropolitana on every access and has no setter. If that
            ' property is reassigned, NorbeTia returns the new value too, so the two cannot drift
            ' apart.
            Return EscolaProfissionalMetropolitana
        End Get
    End Property


    ''' <summary>
    ''' Starts with the value of the ColegioNossaSenhoraLourdes constant, so both names match the
    ''' same school until this property is given another value.
    ''' </summary>
    Public Shared Property ColegioAmorDeus As String = ColegioNossaSenhoraLourdes
    Public Shared Property ColegioSaoJoaoDeBrito As String = "500224226"
    Public Shared Property ColegioValsassina As String = "504768069"
#End Region

    ''' <summary>
    ''' These properties sit outside any region but behave like the ones above: a default value that
    ''' can be replaced at runtime.
    ''' </summary>
    Public Shared Property ColegioDeGaia As String = "501066144"
    Public Shared Property InstitutoDosPupilosDoExercito As String = "600021610"
    Public Shared Property AgrupamentoEscolasSantaMariaFeira As String = "600075443"
    Public Shared Property DrFerreiraSilva As String = "600074137"
    Public Shared Property EscolasAquilinoRibeiro As String = "600082016"
    Public Shared Property AgrupamentoEscolasManuelDaMaia As String = "600079627"
    Public Shared Property AgrupamentoEscolasPrado As String = "600079619"
    Public Shared Property EscolaSecundariaArganil As String = "600084469"

    Public Shared Property EscolaSecundariaRochaPeixoto As String = "600021777"
    Public Shared Property AgrupEscolasMonteCaparica As String = "600077659"
    Public Shared Property ColegioEfanor As String = "502697334"
    ''' <summary>
    ''' Takes the value of the Mozambique constant when the class is initialised. From then on it is
    ''' a separate field that can be changed on its own.
    ''' </summary>
    Public Shared Property EscolaPortuguesaMocambique As String = Mozambique
    Public Shared Property AgrupEscolasCidadeEntroncamento As String = "600085988"
    Public Shared Property AEAmarante As String = "600081435"
    Public Shared Property Abrantes As String = "600072231"
    Public Shared Property SaoJuliaoBarra As String = "600079686"
    Public Shared Property AgrupamentoGilVicente As String = "600083608"
    Public Shared Property AgrupamentoElvas As String = "600078582"
    Public Shared Property AntonioArroio As String = "600003108"

    Public Shared Property DrFlavioFPResende As String = "600015165"


    Public Shared Property SFranciscoAssis As String = "5401159439"
    Public Shared Property AgrupamentoEscolasTemplarios As String = "600085317"



    ''' <summary>
    ''' With the error flag set to True, any reference to this property fails to compile, which
    ''' sends callers to ColegioStMaria31Maio. The two have separate backing fields, so assigning
    ''' ColegioStMaria31Maio does not change this one.
    ''' </summary>
    <Obsolete("Usar ColegioStMaria31Maio", True)>
    Public Shared Property ColegioSantaMaria As String = "505180774"

    ''' <summary>
    ''' Holds the same string as the obsolete ColegioSantaMaria above and is the name to use for
    ''' this school.
    ''' </summary>
    Public Shared Property ColegioStMaria31Maio As String = "505180774"

    Public Shared Property FreiJoao_VilaConde As String = "600075516"
    Public Shared Property ExternatoFreiLuisSousa As String = "506692663"
    Public Shared Property ExternatoSantaMargarida As String = "501090444"

    Public Shared Property ColegioTalatonaAngola As String = "999999001"

    Public Shared Property ColegioTalatonaKids As String = "5484004314"

    Public Shared Property CentroHelenKeller As String = "500745579"

    Public Shared Property ColegioMachadoRuivo As String = "501670084"
    Public Shared Property AgrupamentoEscolasInfanteDHenrique As String = "600075796"
    Public Shared Property AgrupamentoEscolasAver_o_Mar As String = "600078140"
    ''' <summary>
    ''' Same string as Braamcamp in the Amadora/Sintra region. As separate properties, reassigning
    ''' one leaves the other unchanged, so after a runtime change they may no longer match the same
    ''' NIF.
    ''' </summary>
    Public Shared Property AgrupamentoEscolasBraamcampFreire As String = "600074579"
    Public Shared Property ColegioCEBES As String = "501943552"
    Public Shared Property AgrupamentoDeEscolasDeMontemorONovo As String = "600080277"
    Public Shared Property ColegioRainhaSantaIsabel As String = "500967300"

#Region " Agrupamento de Amadora/Sintra "
    ''' <summary>
    ''' The Amadora/Sintra region is only a source grouping. No member collects these schools, so
    ''' code that tests for the group has to check each property.
    ''' </summary>
    Public Shared Property Ramada As String = "600013901"

    Public Shared Property Sudoeste As String = "600079678"
    Public Shared Property PedroAlexandrino As String = "600074749"

    ''' <remarks>Estas duas escolas vieram a constituir um grupo em 2014/2015</remarks>
    Public Shared Property Braamcamp As String = "600074579"

    Public Shared Property Canecas As String = "600079457"
    Public Shared Property BoaAgua As String = "600083780"
#End Region

    Public Shared Property Zarco As String = "600018105"
    Public Shared Property EscolaSecundariaJoseRegio As String = "600013804"
    Public Shared Property EscolaProfissionalSybenia As String = "503017728"
    Public Shared Property EscolaN1Gondomar As String = "600085465"
    Public Shared Property EscolaProfValongo As String = "504567543"
    Public Shared Property Imultimedia As String = "504626612"

    ''' <summary>
    ''' Built once, when the class is initialised, as a new List holding the AmatoLusitano string.
    ''' At first, Contains is true only for that NIF. The list is shared and mutable, and the
    ''' property can be set, so any caller's Add, Remove or replacement changes what every later
    ''' reader sees.
    ''' </summary>
    Public Shared Property MunicipioCasteloBranco As List(Of String) = {AmatoLusitano}.ToList()

End Class
