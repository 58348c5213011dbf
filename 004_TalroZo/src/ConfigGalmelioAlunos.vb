''' <summary>
''' Answers per-school configuration questions for the Galmelio student module through shared
''' members that need no instance. Each query resolves a school NIF, either the one passed in or the
''' current school's NIF from EscolaService, and builds a new ConfigGalmelioAlunosManager for it. It
''' then returns that manager's answer unchanged. Nothing is cached between calls and no state is
''' shared, so the calls can be made in any order, and every no-NIF call looks the school up again.
''' </summary>
Public Class ConfigGalmelioAlunos

    ''' <summary>
    ''' Shared pass-throughs to ConfigGalmelioAlunosManager, one per school-specific behaviour or
    ''' feature. Overloads with no nif answer for the current school. Overloads with a nif answer
    ''' for that school. Several checks have only one of the two forms, so the form that exists
    ''' decides whether a caller must supply the NIF.
    ''' </summary>
    Public Class SingularCases


        ''' <summary>
        ''' Resolves the current school's NIF by asking GLOBAL_.EscolaService for the Galmelio
        ''' application item. Every no-argument overload in this class reaches the service through
        ''' here, so each of those checks costs one lookup plus one manager construction.
        ''' </summary>
        Private Shared Function GetNif() As String
            Return GLOBAL_.EscolaService.GetNIFEscola(1, MilaLia.Core.Shared.AppItem.Galmelio)
        End Function

        ''' <summary>
        ''' Builds a manager for the current school by feeding GetNif into the NIF overload. A
        ''' change of current school between two calls is therefore picked up on the next call.
        ''' </summary>
        Public Shared Function GetManager() As ConfigGalmelioAlunosManager
            Return GetManager(GetNif)
        End Function

        ''' <summary>
        ''' All forwarding members end here. A new manager is created for every call, so callers
        ''' that run many checks for one school can call this once and reuse the returned instance
        ''' to avoid repeated construction.
        ''' </summary>
        Public Shared Function GetManager(ByVal nif As String) As ConfigGalmelioAlunosManager
            Return New ConfigGalmelioAlunosManager(nif)
        End Function


        ''' <summary>
        ''' The school-year argument goes straight to the manager, so the answer can differ from one
        ''' year to another for the same school.
        ''' </summary>
        Public Shared Function EscolaUsaSemestres(ByVal ano As Integer) As Boolean

            Return GetManager.EscolaUsaSemestres(ano)

        End Function

        Public Shared Function DTApenasJustificaFaltasDaTurma() As Boolean

            Return GetManager.DTApenasJustificaFaltasDaTurma()

        End Function


        ''' <summary>
        ''' The parameterless form forwards True as okperfil. It matches calling the other overload
        ''' with True, and it leaves any extra decision based on that flag to the manager.
        ''' </summary>
        Public Shared Function PontualidadeSumarioPermitida() As Boolean

            Return GetManager.PontualidadeSumarioPermitida(True)

        End Function

        ''' <summary>
        ''' Lets the caller supply okperfil, presumably from its own check of the user's profile.
        ''' This class does nothing with the flag except pass it on.
        ''' </summary>
        Public Shared Function PontualidadeSumarioPermitida(ByVal okperfil As Boolean) As Boolean

            Return GetManager.PontualidadeSumarioPermitida(okperfil)

        End Function


        Public Shared Function ColegioEvbelix() As Boolean

            Return GetManager.ColegioEvbelix()

        End Function

        Public Shared Function SecundariaGalrebex() As Boolean

            Return GetManager.SecundariaGalrebex()

        End Function

        Public Shared Function ObvaRio() As Boolean

            Return GetManager.ObvaRio()

        End Function

        Public Shared Function EvdeTo() As Boolean

            Return GetManager.EvdeTo()

        End Function

    ''' <summary>
    ''' Same pass-through as its neighbours, for the current school only; there is no NIF overload.
    ''' </summary>
    Public Shared Function TellaLix() As Boolean

        Return GetManager.TellaLix()

    End Function

        Public Shared Function MarcarSumarioExistenteComoPontualidade() As Boolean

            Return GetManager.MarcarSumarioExistenteComoPontualidade()

        End Function


        Public Shared Function LanveBex() As Boolean

            Return GetManager.LanveBex()

        End Function

        Public Shared Function ElreDex() As Boolean

            Return GetManager.ElreDex()

        End Function

        Public Shared Function SolviRio() As Boolean

            Return GetManager.SolviRio()

        End Function

        Public Shared Function Elrinia() As Boolean

            Return GetManager.Elrinia()

        End Function

        Public Shared Function ColegioRalvoVan() As Boolean

            Return GetManager.ColegioRalvoVan()

        End Function


        ''' <summary>
        ''' Overload for an explicit school. It lets a caller test a school other than the current
        ''' one, for example while processing data that belongs to another NIF.
        ''' </summary>
        Public Shared Function ColegioRalvoVan(ByVal nif As String) As Boolean

            Return GetManager(nif).ColegioRalvoVan()

        End Function


        Public Shared Function ColegioDrarafen() As Boolean

            Return GetManager.ColegioDrarafen()

        End Function

        Public Shared Function ColegioWelvoTix() As Boolean

            Return GetManager.ColegioWelvoTix()

        End Function

        Public Shared Function ColegioBeldeMex() As Boolean

            Return GetManager.ColegioBeldeMex()

        End Function

        Public Shared Function ColegioEvbeNo() As Boolean

            Return GetManager.ColegioEvbeNo()

        End Function

        ''' <summary>
        ''' Explicit-NIF form of ColegioEvbeNo. It skips the EscolaService lookup entirely.
        ''' </summary>
        Public Shared Function ColegioEvbeNo(ByVal nif As String) As Boolean

            Return GetManager(nif).ColegioEvbeNo()

        End Function


        ''' <summary>
        ''' Only a NIF form exists, so every caller must already know which school it is asking
        ''' about.
        ''' </summary>
        Public Shared Function ColegioFenneLio(ByVal nif As String) As Boolean

            Return GetManager(nif).ColegioFenneLio()

        End Function


        Public Shared Function AgrupObroRel() As Boolean

            Return GetManager.AgrupObroRel()

        End Function


        Public Shared Function EscolaSecundariaDraveRen() As Boolean

            Return GetManager.EscolaSecundariaDraveRen()

        End Function

        Public Shared Function AgrupEscolasDrEvraZo() As Boolean

            Return GetManager.AgrupEscolasDrEvraZo()

        End Function

        Public Shared Function AgrupEscolasWelvevex() As Boolean

            Return GetManager.AgrupEscolasWelvevex()

        End Function


        Public Shared Function MostraApelido() As Boolean

            Return GetManager.MostraApelido()

        End Function

        Public Shared Function EB056ComECTPAF() As Boolean

            Return GetManager.EB056ComECTPAF()

        End Function

        Public Shared Function Licenciatura() As Boolean

            Return GetManager.Licenciatura()

        End Function


        Public Shared Function CarregaApenasAlgunsCursosSecundario() As Boolean

            Return GetManager.CarregaApenasAlgunsCursosSecundario()

        End Function

        Public Shared Function EscolaContextoEmpresarial() As Boolean

            Return GetManager.EscolaContextoEmpresarial()

        End Function


        ''' <summary>
        ''' Only a NIF form exists, so the caller must supply the school.
        ''' </summary>
        Public Shared Function CymeRix(ByVal nif As String) As Boolean

            Return GetManager(nif).CymeRix()

        End Function

        Public Shared Function AgrupamentoEscolasLanteRen() As Boolean

            Return GetManager.AgrupamentoEscolasLanteRen()

        End Function


        ''' <summary>
        ''' Explicit-NIF counterpart of the overload above. Both forms reach the same manager method
        ''' and differ only in where the NIF comes from.
        ''' </summary>
        Public Shared Function AgrupamentoEscolasLanteRen(ByVal nif As String) As Boolean

            Return GetManager(nif).AgrupamentoEscolasLanteRen()

        End Function

        Public Shared Function AgrupamentoEscolasCalraRio() As Boolean

            Return GetManager.AgrupamentoEscolasCalraRio()

        End Function

        Public Shared Function AgrupamentoEscolasCalraRio(ByVal nif As String) As Boolean

            Return GetManager(nif).AgrupamentoEscolasCalraRio()

        End Function

        Public Shared Function AgrupamentoEscolasMimeVia() As Boolean

            Return GetManager.AgrupamentoEscolasMimeVia()

        End Function

        Public Shared Function AgrupamentoEscolasMimeVia(ByVal nif As String) As Boolean

            Return GetManager(nif).AgrupamentoEscolasMimeVia()

        End Function


        Public Shared Function AgrupamentoEscolasSylaFen() As Boolean

            Return GetManager.AgrupamentoEscolasSylaFen()

        End Function

        Public Shared Function AgrupamentoEscolasSylaFen(ByVal nif As String) As Boolean

            Return GetManager(nif).AgrupamentoEscolasSylaFen()

        End Function

        ''' <summary>
        ''' The NIF is passed in under the name nifEscola. The no-argument overload below routes
        ''' through this method instead of calling GetManager with no arguments.
        ''' </summary>
        Public Shared Function DTeditaAcoesDisciplinaresTurma(ByVal nifEscola As String) As Boolean
            Return GetManager(nifEscola).DTeditaAcoesDisciplinaresTurma()
        End Function

        ''' <summary>
        ''' Takes the current school from GetNif and delegates to the overload above. The result is
        ''' the same as going through the parameterless GetManager.
        ''' </summary>
        Public Shared Function DTeditaAcoesDisciplinaresTurma() As Boolean
            Return DTeditaAcoesDisciplinaresTurma(GetNif)
        End Function

        Public Shared Function ExtFenreLia() As Boolean

            Return GetManager.ExtFenreLia()

        End Function

        Public Shared Function ExportacaoSIGE_BotaoFiliacao() As Boolean

            Return GetManager.ExportacaoSIGE_BotaoFiliacao()

        End Function

        ''' <summary>
        ''' Current-school form of the SIGE timetable export switch. It gives the same answer as the
        ''' NIF overload below when that overload is given the current school's NIF.
        ''' </summary>
        Public Shared Function UsaExportacaoHorariosSIGE_V2() As Boolean

            Return GetManager.UsaExportacaoHorariosSIGE_V2()

        End Function

        Public Shared Function UsaExportacaoHorariosSIGE_V2(ByVal nif As String) As Boolean

            Return GetManager(nif).UsaExportacaoHorariosSIGE_V2()

        End Function

        Public Shared Function ColegioSELRIDOR() As Boolean
            Return GetManager.ColegioSELRIDOR()
        End Function

        Public Shared Function ColegioSELRIDOR(ByVal nif As String) As Boolean
            Return GetManager(nif).ColegioSELRIDOR()
        End Function

        Public Shared Function AssociacaoBRIVIZO() As Boolean
            Return GetManager.AssociacaoBRIVIZO()
        End Function

        Public Shared Function AssociacaoBRIVIZO(ByVal nif As String) As Boolean
            Return GetManager(nif).AssociacaoBRIVIZO()
        End Function

        Public Shared Function PodeEditarNumeroProcessoNovoAluno() As Boolean
            Return GetManager.PodeEditarNumeroProcessoNovoAluno()
        End Function


        ''' <summary>
        ''' Only a NIF form exists, and it also needs the school year. A caller working with the
        ''' current school has to obtain the NIF itself and pass it together with AnoLectivo.
        ''' </summary>
        Public Shared Function UsaMX_CEF_Manual(ByVal NIF As String, ByVal AnoLectivo As Integer) As Boolean
            Return GetManager(NIF).UsaMX_CEF_Manual(AnoLectivo)
        End Function

        Public Shared Function EscolaSecundariaEvteRo() As Boolean
            Return GetManager.EscolaSecundariaEvteRo()
        End Function

        ''' <summary>
        ''' Explicit-NIF form. It constructs the manager directly from the given string, without
        ''' consulting EscolaService.
        ''' </summary>
        Public Shared Function EscolaSecundariaEvteRo(ByVal nif As String) As Boolean

            Return GetManager(nif).EscolaSecundariaEvteRo()
        End Function

        Public Shared Function EscolaProfissionalSybenia() As Boolean

            Return GetManager.EscolaProfissionalSybenia()

        End Function

        Public Shared Function EscolaProfissionalSybenia(ByVal nif As String) As Boolean

            Return GetManager(nif).EscolaProfissionalSybenia()

        End Function

        Public Shared Function EscolaProfissionalIxtalor() As Boolean
            Return GetManager.EscolaProfissionalIxtalor()
        End Function

        Public Shared Function EscolaN1Garsalia() As Boolean
            Return GetManager.EscolaN1Garsalia()
        End Function

        Public Shared Function Meltevia() As Boolean
            Return GetManager.Meltevia()
        End Function

        Public Shared Function Meltevia(ByVal nif As String) As Boolean
            Return GetManager(nif).Meltevia()
        End Function


        ''' <summary>
        ''' The current-school and explicit-NIF forms reach the same manager method and differ only
        ''' in how the NIF is resolved.
        ''' </summary>
        Public Shared Function Mozambique() As Boolean
            Return GetManager.Mozambique()
        End Function


        Public Shared Function Mozambique(ByVal nif As String) As Boolean
            Return GetManager(nif).Mozambique()
        End Function

        Public Shared Function ESBrirelin() As Boolean
            Return GetManager.ESBrirelin()
        End Function
        Public Shared Function ESBrirelin(ByVal nif As String) As Boolean
            Return GetManager(nif).ESBrirelin()
        End Function
        Public Shared Function TimorLeste() As Boolean
            Return GetManager.TimorLeste()
        End Function
        Public Shared Function TimorLeste(ByVal nif As String) As Boolean
            Return GetManager(nif).TimorLeste()
        End Function
        ''' <summary>
        ''' Calling GetManager() with parentheses is the same call as GetManager without them. Both
        ''' resolve the current school.
        ''' </summary>
        Public Shared Function ObraLorAngola() As Boolean
            Return GetManager().ObraLorAngola()
        End Function

        Public Shared Function ObraLorAngola(nif As String) As Boolean
            Return GetManager(nif).ObraLorAngola()
        End Function

        Public Shared Function ColegioGalnozoAngola() As Boolean
            Return GetManager().ColegioGalnozoAngola()
        End Function

        Public Shared Function ColegioGalnozoAngola(nif As String) As Boolean
            Return GetManager(nif).ColegioGalnozoAngola()
        End Function

        ''' <summary>
        ''' The NIF form is declared before the current-school form here. Overload resolution in
        ''' Visual Basic depends on the arguments, not on the order of declaration.
        ''' </summary>
        Public Shared Function CamiloDalroTecAngola(nif As String) As Boolean
            Return GetManager(nif).CamiloDalroTecAngola()
        End Function

        Public Shared Function CamiloDalroTecAngola() As Boolean
            Return GetManager.CamiloDalroTecAngola()
        End Function

        ''' <summary>
        ''' Only a current-school form exists, so a caller cannot ask whether identity-document
        ''' validation is skipped for any school other than the current one.
        ''' </summary>
        Public Shared Function IgnoraValidacaoDocIDent() As Boolean
            Return GetManager.IgnoraValidacaoDocIDent()
        End Function


        ''' <summary>
        ''' Only a current-school form exists, so a caller cannot ask whether NIF validation is
        ''' skipped for any other school.
        ''' </summary>
        Public Shared Function IgnoraValidacaoNIF() As Boolean
            Return GetManager.IgnoraValidacaoNIF()
        End Function

        ''' <summary>
        ''' Only a NIF form exists, so the caller must pass the school explicitly.
        ''' </summary>
        Public Shared Function Municipio_DalroTec(ByVal nif As String) As Boolean
            Return GetManager(nif).Municipio_DalroTec()
        End Function

        Public Shared Function UsaCandidaturas() As Boolean
            Return GetManager().UsaCandidaturas()
        End Function

        Public Shared Function UsaCandidaturas(nif As String) As Boolean
            Return GetManager(nif).UsaCandidaturas()
        End Function

        Public Shared Function UsaDiretor() As Boolean
            Return GetManager().UsaDiretor()
        End Function

        Public Shared Function UsaDiretor(nif As String) As Boolean
            Return GetManager(nif).UsaDiretor()
        End Function

        ''' <summary>
        ''' The current-school form builds a fresh manager through GetManager(), like every other
        ''' member. Because nothing is cached, repeated calls always reflect the current school.
        ''' </summary>
        Public Shared Function Cargos_AdicionarAlunosSemMatricula() As Boolean
            Return GetManager().Cargos_AdicionarAlunosSemMatricula()
        End Function

        Public Shared Function Cargos_AdicionarAlunosSemMatricula(nif As String) As Boolean
            Return GetManager(nif).Cargos_AdicionarAlunosSemMatricula()
        End Function

        Public Shared Function UsaTiposDocumentoExtraAngola() As Boolean
            Return GetManager().UsaTiposDocumentoExtraAngola()
        End Function

        Public Shared Function UsaTiposDocumentoExtraAngola(nif As String) As Boolean
            Return GetManager(nif).UsaTiposDocumentoExtraAngola()
        End Function


        ''' <summary>
        ''' Only a current-school form exists, so code that handles several schools cannot ask this
        ''' question about any one of them.
        ''' </summary>
        Public Shared Function SMSEnvioAutomaticoFaltasPeloSumario() As Boolean
            Return GetManager().SMSEnvioAutomaticoFaltasPeloSumario()
        End Function


    End Class


End Class
