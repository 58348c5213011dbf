Imports MilaLia.Core.Shared

''' <summary>
''' The per-school switches of the students' app (ConfigGalmelioAlunos.SingularCases asks them), for the
''' school of the NIF given or, given an application, the current school as EscolaService reports it.
''' They are kept as one serialized model per school NIF through NewModelPersistence, the store
''' Consulta.ConfigGalmelioAlunos keeps its settings in; a school with none stored has every switch off.
''' </summary>
Public Class ConfigGalmelioAlunosManager

    ''' <summary>
    ''' Prefix of the store key, to which the trimmed NIF is appended, so NIF 123456789 is read and
    ''' written under ConfigGalmelioAlunosManager_123456789. The constructor and SetConfig trim the
    ''' same way, so a NIF with stray spaces still reaches the same model.
    ''' </summary>
    Private Const ModelPersistenceKey As String = "ConfigGalmelioAlunosManager_"

    ''' <summary>
    ''' The serialized model itself: each Boolean here is returned by a same-named function of the
    ''' manager, and a new instance has every Boolean False and both year lists empty, the same
    ''' values a manager falls back to when nothing is read from the store.
    ''' </summary>
    Public Class Configuracao
        Public Property AgrupEscolasDrEvraZo As Boolean
        Public Property AgrupEscolasWelvevex As Boolean
        Public Property AgrupObroRel As Boolean
        Public Property AgrupamentoEscolasCalraRio As Boolean
        Public Property AgrupamentoEscolasLanteRen As Boolean
        Public Property AgrupamentoEscolasMimeVia As Boolean
        Public Property AgrupamentoEscolasSylaFen As Boolean
        Public Property AssociacaoBRIVIZO As Boolean
        Public Property CamiloDalroTecAngola As Boolean
        Public Property Cargos_AdicionarAlunosSemMatricula As Boolean
        Public Property CarregaApenasAlgunsCursosSecundario As Boolean
        Public Property ColegioBeldeMex As Boolean
        Public Property ColegioDrarafen As Boolean
        Public Property ColegioEvbeNo As Boolean
        Public Property ColegioEvbelix As Boolean
        Public Property ColegioFenneLio As Boolean
        Public Property ColegioGalnozoAngola As Boolean
        Public Property ColegioRalvoVan As Boolean
        Public Property ColegioSELRIDOR As Boolean
        Public Property ColegioWelvoTix As Boolean
        Public Property CymeRix As Boolean
        Public Property DTApenasJustificaFaltasDaTurma As Boolean
        Public Property DTeditaAcoesDisciplinaresTurma As Boolean
        Public Property EB056ComECTPAF As Boolean
        Public Property ESBrirelin As Boolean
        Public Property ElreDex As Boolean
        Public Property Elrinia As Boolean
        Public Property EscolaContextoEmpresarial As Boolean
        Public Property EscolaN1Garsalia As Boolean
        Public Property EscolaProfissionalIxtalor As Boolean
        Public Property EscolaProfissionalSybenia As Boolean
        Public Property EscolaSecundariaDraveRen As Boolean
        Public Property EscolaSecundariaEvteRo As Boolean
        Public Property EvdeTo As Boolean
        Public Property ExportacaoSIGE_BotaoFiliacao As Boolean
        Public Property ExtFenreLia As Boolean
        Public Property IgnoraValidacaoDocIDent As Boolean
        Public Property IgnoraValidacaoNIF As Boolean
        Public Property LanveBex As Boolean
        Public Property Licenciatura As Boolean
        Public Property MarcarSumarioExistenteComoPontualidade As Boolean
        Public Property Meltevia As Boolean
        Public Property MostraApelido As Boolean
        Public Property Mozambique As Boolean
        Public Property Municipio_DalroTec As Boolean
        Public Property ObraLorAngola As Boolean
        Public Property ObvaRio As Boolean
        Public Property PodeEditarNumeroProcessoNovoAluno As Boolean
        Public Property SMSEnvioAutomaticoFaltasPeloSumario As Boolean
        Public Property SecundariaGalrebex As Boolean
        Public Property SolviRio As Boolean
        Public Property TellaLix As Boolean
        Public Property TimorLeste As Boolean
        Public Property UsaCandidaturas As Boolean
        Public Property UsaDiretor As Boolean
        Public Property UsaExportacaoHorariosSIGE_V2 As Boolean
        Public Property UsaTiposDocumentoExtraAngola As Boolean
        ''' <summary>
        ''' Unlike the other switches, its function ANDs it with the caller's profile flag, so True
        ''' here alone does not allow punctuality marking.
        ''' </summary>
        Public Property PontualidadeSumarioPermitida As Boolean
        ''' <summary>The school years (by their starting year) in which the school works in semesters.</summary>
        Public Property AnosComSemestres As New List(Of Integer)
        ''' <summary>The school years in which the CEF courses' MX is entered by hand.</summary>
        Public Property AnosMX_CEF_Manual As New List(Of Integer)
    End Class

    ''' <summary>
    ''' Trimmed, and the empty string rather than Nothing when the constructor is given Nothing; it
    ''' is the NIF the model was looked up by.
    ''' </summary>
    Public ReadOnly Property Nif As String
    ''' <summary>
    ''' Never Nothing after construction. It is read from the store once, in the constructor, and
    ''' the functions below only read this object; changing its properties alters their results for
    ''' this instance but stores nothing until the model is passed to SetConfig.
    ''' </summary>
    Public ReadOnly Property Config As Configuracao

    ''' <summary>
    ''' A blank NIF skips the store and leaves Config empty for the next line to fill; with "
    ''' 123456789 " the NIF becomes "123456789" before the key is built. When the store gives back
    ''' Nothing, the second check supplies a fresh Configuracao, so both cases end the same.
    ''' </summary>
    Public Sub New(ByVal nif As String)
        Me.Nif = If(nif, "").Trim()
        If Me.Nif <> "" Then Config = NewModelPersistence.DeSerializeModel(Of Configuracao)(ModelPersistenceKey & Me.Nif)
        If Config Is Nothing Then Config = New Configuracao
    End Sub

    ''' <summary>
    ''' Resolves the NIF of school 1 for the given application through EscolaService and chains to
    ''' the NIF constructor, where a Nothing or blank NIF counts as no stored model.
    ''' </summary>
    Public Sub New(ByVal app As AppItem)
        Me.New(GLOBAL_.EscolaService.GetNIFEscola(1, app))
    End Sub

    ''' <summary>Stores the school's switches.</summary>
    Public Shared Sub SetConfig(ByVal nif As String, ByVal config As Configuracao)
        ' A blank NIF or a Nothing model is ignored without error, so nothing is stored and the
        ' caller is not told. Managers built earlier keep the Config they loaded; only managers
        ' constructed afterwards read the new model.
        If String.IsNullOrWhiteSpace(nif) OrElse config Is Nothing Then Return
        NewModelPersistence.SerializeModel(config, ModelPersistenceKey & nif.Trim())
    End Sub

    ''' <summary>
    ''' ano must be the school year's starting year, the form the list stores. A Nothing list counts
    ''' as no semesters instead of throwing.
    ''' </summary>
    Public Function EscolaUsaSemestres(ByVal ano As Integer) As Boolean
        Return Config.AnosComSemestres IsNot Nothing AndAlso Config.AnosComSemestres.Contains(ano)
    End Function

    ''' <summary>
    ''' Same lookup as EscolaUsaSemestres, on the CEF list: a year absent from it, or a Nothing
    ''' list, means the MX is not entered by hand.
    ''' </summary>
    Public Function UsaMX_CEF_Manual(ByVal anoLectivo As Integer) As Boolean
        Return Config.AnosMX_CEF_Manual IsNot Nothing AndAlso Config.AnosMX_CEF_Manual.Contains(anoLectivo)
    End Function

    ''' <summary>
    ''' Whether a summary may be marked before the lesson (punctuality): the school's switch, and only
    ''' for a caller whose profile allows it (okperfil).
    ''' </summary>
    Public Function PontualidadeSumarioPermitida(ByVal okperfil As Boolean) As Boolean
        ' okperfil is tested first and AndAlso short-circuits, so with okperfil False the answer
        ' is False without reading the switch; with True it is the school's switch.
        Return okperfil AndAlso Config.PontualidadeSumarioPermitida
    End Function

    ''' <summary>
    ''' From here on each function returns the same-named switch of Config as loaded, with no store
    ''' access and no further condition.
    ''' </summary>
    Public Function AgrupEscolasDrEvraZo() As Boolean
        Return Config.AgrupEscolasDrEvraZo
    End Function

    Public Function AgrupEscolasWelvevex() As Boolean
        Return Config.AgrupEscolasWelvevex
    End Function

    Public Function AgrupObroRel() As Boolean
        Return Config.AgrupObroRel
    End Function

    Public Function AgrupamentoEscolasCalraRio() As Boolean
        Return Config.AgrupamentoEscolasCalraRio
    End Function

    Public Function AgrupamentoEscolasLanteRen() As Boolean
        Return Config.AgrupamentoEscolasLanteRen
    End Function

    Public Function AgrupamentoEscolasMimeVia() As Boolean
        Return Config.AgrupamentoEscolasMimeVia
    End Function

    Public Function AgrupamentoEscolasSylaFen() As Boolean
        Return Config.AgrupamentoEscolasSylaFen
    End Function

    Public Function AssociacaoBRIVIZO() As Boolean
        Return Config.AssociacaoBRIVIZO
    End Function

    Public Function CamiloDalroTecAngola() As Boolean
        Return Config.CamiloDalroTecAngola
    End Function

    ''' <summary>
    ''' Only the school's switch decides; no profile or other argument is taken, unlike
    ''' PontualidadeSumarioPermitida.
    ''' </summary>
    Public Function Cargos_AdicionarAlunosSemMatricula() As Boolean
        Return Config.Cargos_AdicionarAlunosSemMatricula
    End Function

    Public Function CarregaApenasAlgunsCursosSecundario() As Boolean
        Return Config.CarregaApenasAlgunsCursosSecundario
    End Function

    Public Function ColegioBeldeMex() As Boolean
        Return Config.ColegioBeldeMex
    End Function

    Public Function ColegioDrarafen() As Boolean
        Return Config.ColegioDrarafen
    End Function

    Public Function ColegioEvbeNo() As Boolean
        Return Config.ColegioEvbeNo
    End Function

    Public Function ColegioEvbelix() As Boolean
        Return Config.ColegioEvbelix
    End Function

    Public Function ColegioFenneLio() As Boolean
        Return Config.ColegioFenneLio
    End Function

    Public Function ColegioGalnozoAngola() As Boolean
        Return Config.ColegioGalnozoAngola
    End Function

    Public Function ColegioRalvoVan() As Boolean
        Return Config.ColegioRalvoVan
    End Function

    Public Function ColegioSELRIDOR() As Boolean
        Return Config.ColegioSELRIDOR
    End Function

    Public Function ColegioWelvoTix() As Boolean
        Return Config.ColegioWelvoTix
    End Function

    Public Function CymeRix() As Boolean
        Return Config.CymeRix
    End Function

    Public Function DTApenasJustificaFaltasDaTurma() As Boolean
        Return Config.DTApenasJustificaFaltasDaTurma
    End Function

    Public Function DTeditaAcoesDisciplinaresTurma() As Boolean
        Return Config.DTeditaAcoesDisciplinaresTurma
    End Function

    Public Function EB056ComECTPAF() As Boolean
        Return Config.EB056ComECTPAF
    End Function

    Public Function ESBrirelin() As Boolean
        Return Config.ESBrirelin
    End Function

    Public Function ElreDex() As Boolean
        Return Config.ElreDex
    End Function

    Public Function Elrinia() As Boolean
        Return Config.Elrinia
    End Function

    Public Function EscolaContextoEmpresarial() As Boolean
        Return Config.EscolaContextoEmpresarial
    End Function

    Public Function EscolaN1Garsalia() As Boolean
        Return Config.EscolaN1Garsalia
    End Function

    Public Function EscolaProfissionalIxtalor() As Boolean
        Return Config.EscolaProfissionalIxtalor
    End Function

    Public Function EscolaProfissionalSybenia() As Boolean
        Return Config.EscolaProfissionalSybenia
    End Function

    Public Function EscolaSecundariaDraveRen() As Boolean
        Return Config.EscolaSecundariaDraveRen
    End Function

    Public Function EscolaSecundariaEvteRo() As Boolean
        Return Config.EscolaSecundariaEvteRo
    End Function

    Public Function EvdeTo() As Boolean
        Return Config.EvdeTo
    End Function

    Public Function ExportacaoSIGE_BotaoFiliacao() As Boolean
        Return Config.ExportacaoSIGE_BotaoFiliacao
    End Function

    Public Function ExtFenreLia() As Boolean
        Return Config.ExtFenreLia
    End Function

    ''' <summary>
    ''' This and IgnoraValidacaoNIF are separate switches: turning one on leaves the other as
    ''' stored.
    ''' </summary>
    Public Function IgnoraValidacaoDocIDent() As Boolean
        Return Config.IgnoraValidacaoDocIDent
    End Function

    Public Function IgnoraValidacaoNIF() As Boolean
        Return Config.IgnoraValidacaoNIF
    End Function

    Public Function LanveBex() As Boolean
        Return Config.LanveBex
    End Function

    Public Function Licenciatura() As Boolean
        Return Config.Licenciatura
    End Function

    ''' <summary>
    ''' Kept apart from the PontualidadeSumarioPermitida switch: this one is not combined with the
    ''' caller's profile here, and neither switch implies the other.
    ''' </summary>
    Public Function MarcarSumarioExistenteComoPontualidade() As Boolean
        Return Config.MarcarSumarioExistenteComoPontualidade
    End Function

    Public Function Meltevia() As Boolean
        Return Config.Meltevia
    End Function

    Public Function MostraApelido() As Boolean
        Return Config.MostraApelido
    End Function

    ''' <summary>
    ''' Nothing in the model makes these school and country switches exclusive; several can be True
    ''' in one stored model, and each function reports only its own.
    ''' </summary>
    Public Function Mozambique() As Boolean
        Return Config.Mozambique
    End Function

    Public Function Municipio_DalroTec() As Boolean
        Return Config.Municipio_DalroTec
    End Function

    Public Function ObraLorAngola() As Boolean
        Return Config.ObraLorAngola
    End Function

    Public Function ObvaRio() As Boolean
        Return Config.ObvaRio
    End Function

    ''' <summary>
    ''' Read once per manager: if this is turned on after the manager was built, the manager keeps
    ''' returning the old value.
    ''' </summary>
    Public Function PodeEditarNumeroProcessoNovoAluno() As Boolean
        Return Config.PodeEditarNumeroProcessoNovoAluno
    End Function

    Public Function SMSEnvioAutomaticoFaltasPeloSumario() As Boolean
        Return Config.SMSEnvioAutomaticoFaltasPeloSumario
    End Function

    Public Function SecundariaGalrebex() As Boolean
        Return Config.SecundariaGalrebex
    End Function

    Public Function SolviRio() As Boolean
        Return Config.SolviRio
    End Function

    Public Function TellaLix() As Boolean
        Return Config.TellaLix
    End Function

    Public Function TimorLeste() As Boolean
        Return Config.TimorLeste
    End Function

    ''' <summary>
    ''' Only the stored switch; whether the central enrolment service is configured is checked
    ''' separately, by SharedFunctions.CentralNaoConfigurada, and this function does not consult it.
    ''' </summary>
    Public Function UsaCandidaturas() As Boolean
        Return Config.UsaCandidaturas
    End Function

    Public Function UsaDiretor() As Boolean
        Return Config.UsaDiretor
    End Function

    ''' <summary>
    ''' A plain flag; nothing here relates it to ExportacaoSIGE_BotaoFiliacao, so the two can be set
    ''' in any combination.
    ''' </summary>
    Public Function UsaExportacaoHorariosSIGE_V2() As Boolean
        Return Config.UsaExportacaoHorariosSIGE_V2
    End Function

    Public Function UsaTiposDocumentoExtraAngola() As Boolean
        ' Independent of the country-named switches such as ObraLorAngola or CamiloDalroTecAngola:
        ' this flag can be on or off whatever they hold.
        Return Config.UsaTiposDocumentoExtraAngola
    End Function

End Class
