Namespace Cursos

    ''' <summary>
    ''' A course defined in code rather than in the database: its fixed data and its subjects, each with one
    ''' weekly load per school year. The course classes inherit it and fill Disciplinas in their constructor;
    ''' a new Curso serves as the catalogue of their shared Instances.
    ''' </summary>
    Public Class Curso
        Implements ICurso

        Property ID As Integer
        Property Nome As String
        Property Nivel As NivelEnsinoAN
        Property Disciplinas As New List(Of Curso.Disciplina)
        Property AnoFinalCurso As Integer
        Property AreaFormacao As String
        Property TipoEnsino As TipoEnsinoArtistico
        Property DecretoLei As String

        ''' <summary>
        ''' The artistic subjects, which the articulated/supletive variant of a course copies.
        ''' </summary>
        Public Property DisciplinasArtistico As New List(Of Curso.Disciplina)

        ''' <summary>
        ''' Years are derived from Nivel, so Nivel must be set before any ConstroiDisciplina call,
        ''' since each call checks its cargas against these years.
        ''' </summary>
        Public Function ListaAnosCurso() As AnoEscolar()
            Return AnoEscolar.AnosNivel(Nivel)
        End Function

        ''' <summary>
        ''' Every course defined in code: the technical courses of the 2nd cycle of secondary education, then the
        ''' artistic ones. Builds a new list on every call, but the courses in it are the shared Instance of each class.
        ''' </summary>
        Public Function ListaCursos() As List(Of Curso) Implements ICurso.ListaCursos
            Dim l As New List(Of Curso)
            l.AddRange(ListaCursosTecnicos())
            l.AddRange(ListaCursosArtisticos())
            Return l
        End Function

        ''' <summary>
        ''' Returns the first course whose ID matches, or Nothing when none does.
        ''' </summary>
        Public Function CursoByID(ByVal idCurso As Integer) As Curso Implements ICurso.CursoByID
            Return ListaCursos().Find(Function(x) x.ID = idCurso)
        End Function

        ''' <summary>
        ''' The courses whose ID is in the list, in catalogue order; ids with no course are skipped.
        ''' </summary>
        Public Function CursosByListOfIDs(lIdsCurso As List(Of Integer)) As List(Of Curso) Implements ICurso.CursosByListOfIDs
            Return ListaCursos().FindAll(Function(x) lIdsCurso.Contains(x.ID))
        End Function

        ''' <summary>
        ''' The technical courses of the 2nd cycle of secondary education (Nivel 39).
        ''' </summary>
        Public Function ListaCursosTecnicos() As List(Of Curso)
            Dim l As New List(Of Curso) From {
                CursoTecnicoContabilidadeAdministracaoServicos.Instance, CursoTecnicoAdministracaoPublicaAdministracaoServicos.Instance,
                CursoTecnicoEstatisticaPlaneamentodministracaoServicos.Instance, CursoTecnicoContabilidadeGestaoAdministracaoServicos.Instance,
                CursoTecnicoSecretariadoAdministracaoServicos.Instance, CursoTecnicoTopografoConstrucaoCivil.Instance,
                CursoTecnicoElectronicaAudioElectricidadeElectronicaTelecomunicacoes.Instance, CursoTecnicoElectronicaTelecomunicacoesElectricidadeElectronicaTelecomunicacoes.Instance,
                CursoTecnicoMecatronicaElectricidadeElectronicaTelecomunicacoes.Instance, CursoTecnicoEnergiaInstalacoesElectricasElectricidadeElectronicaTelecomunicacoes.Instance,
                CursoTecnicoElectronicaAutomacaoInstrumentacaoElectricidadeElectronicaTelecomunicacoes.Instance, CursoTecnicoElecticidadeElectronicaAutoElectricidadeElectronicaTelecomunicacoes.Instance,
                CursoTecnicoPerfuracaoProducaoPetroliferasIndustriasExtractivas.Instance, CursoTecnicoGeologiaMinasIndustriasExtractivas.Instance,
                CursoTecnicoInformaticaInformatica.Instance, CursoTecnicoRefinacaoIndustriasExtractivas.Instance,
                CursoTecnicoInformaticaGestaoInformatica.Instance, CursoTecnicoGestaoSistemasInformaticosInformatica.Instance,
                CursoTecnicoManutencaoIndustrialMecanica.Instance, CursoTecnicoInformaticaSistemasMultimedia.Instance,
                CursoTecnicoFrioClimatizacaoMecanica.Instance, CursoTecnicoManutencaoIndustrialMecanicaInstitutoNacionalPetroleos.Instance,
                CursoTecnicoMaquinasMotoresMecanica.Instance, CursoTecnicoMetalomecanicaMecanica.Instance,
                CursoTecnicoAmbienteControloQualidadeQuimica.Instance, CursoTecnicoQuimicaIndustrialQuimica.Instance}
            AcrescentaCursosTecnicos(l)
            Return l
        End Function

        ''' <summary>
        ''' The artistic courses (music, dance, Gregorian chant and theatre) of Portaria 223-A/2018 and 229-A/2018.
        ''' </summary>
        Public Function ListaCursosArtisticos() As List(Of Curso)
            Dim l As New List(Of Curso) From {
                CursoBasicoDeMusica1Ciclo.Instance, CursoBasicoDeDanca1Ciclo.Instance,
                CursoBasicoDeMusica2Ciclo.Instance, CursoBasicoDeDanca2Ciclo.Instance, CursoBasicoDeCantoGregoriano2Ciclo.Instance,
                CursoBasicoDeMusica3Ciclo.Instance, CursoBasicoDeDanca3Ciclo.Instance, CursoBasicoDeCantoGregoriano3Ciclo.Instance}
            l.AddRange(ListaCursosArtisticosArticuladosSupletivos())
            Return l
        End Function

        Public Function ListaCursosArtisticosArticuladosSupletivos() As List(Of Curso)
            Return New List(Of Curso) From {
                CursoBasicoDeMusica1CicloArticuladoSupletivo.Instance, CursoBasicoDeDanca1CicloArticuladoSupletivo.Instance,
                CursoBasicoDeMusica2CicloArticuladoSupletivo.Instance, CursoBasicoDeDanca2CicloArticuladoSupletivo.Instance,
                CursoBasicoDeCantoGregoriano2CicloArticuladoSupletivo.Instance, CursoBasicoDeTeatro2CicloArticuladoSupletivo.Instance,
                CursoBasicoDeMusica3CicloArticuladoSupletivo.Instance, CursoBasicoDeDanca3CicloArticuladoSupletivo.Instance,
                CursoBasicoDeCantoGregoriano3CicloArticuladoSupletivo.Instance, CursoBasicoDeTeatro3CicloArticuladoSupletivo.Instance,
                CursoSecundarioMusicaArticuladoSupletivo.Instance, CursoSecundarioDancaArticuladoSupletivo.Instance,
                CursoSecundarioCantoArticuladoSupletivo.Instance, CursoSecundarioCantoGregorianoArticuladoSupletivo.Instance}
        End Function

        ''' <summary>
        ''' cargas holds one weekly load per school year, in the order AnosNivel returns the years.
        ''' For example, {3, 3, 2} on a three-year level gives 3, 3 and 2 hours. Any other length
        ''' throws.
        ''' </summary>
        Protected Function ConstroiDisciplina(ByVal idDisciplina As Integer, ByVal cargas() As Double, ByVal comp As Componente) As Curso.Disciplina
            Return ConstroiDisciplina(idDisciplina, cargas, Grupo.SemGrupo, comp)
        End Function
        Protected Function ConstroiDisciplina(ByVal idDisciplina As Integer, ByVal cargas() As Double, Optional Grupo As Grupo = Grupo.SemGrupo, Optional Componente As Componente = Componente.Geral) As Curso.Disciplina
            Dim anos = ListaAnosCurso()
            If anos.Count <> cargas.Count Then
                Throw New Exception("Numero de cargas inválidas, " & anos.Count & " cargas esperadas. IDDisciplina " & idDisciplina)
            End If
            Dim rL As New List(Of Curso.Disciplina.RegrasLectivas)
            For i = 1 To anos.Count
                rL.Add(New Curso.Disciplina.RegrasLectivas() With {.Ano = anos(i - 1), .Carga = cargas(i - 1), .Componentes = {Componente}})
            Next
            Return New Curso.Disciplina() With {.IDDisciplina = idDisciplina, .IDGrupo = Grupo, .Distribuicao = rL}
        End Function

        ''' <summary>
        ''' Adds the subject to Disciplinas and to DisciplinasArtistico, the list the articulated course copies.
        ''' </summary>
        Protected Sub AddToDisciplinasAndArtistico(disciplina As Curso.Disciplina)
            Disciplinas.Add(disciplina)
            DisciplinasArtistico.Add(disciplina)
        End Sub

        ''' <summary>
        ''' Numbers Ordem 1, 2, 3 and so on, following the order in which subjects were added to
        ''' Disciplinas.
        ''' </summary>
        Protected Sub SetOrdemOnDisciplinasByIndex()
            Dim idx As Integer = 1
            For Each d In Disciplinas
                d.Ordem = idx
                idx += 1
            Next
        End Sub

        ''' <summary>
        ''' A subject of the course: its group of options and its load in each school year.
        ''' Ordem 0 means no order was set.
        ''' </summary>
        Public Class Disciplina
            Property IDDisciplina As Integer
            Property IDGrupo As Grupo
            Property Ordem As Integer
            Property Distribuicao As New List(Of RegrasLectivas)

            Public Class RegrasLectivas
                Property Ano As AnoEscolar
                Property Carga As Double
                Property Componentes As Componente()
            End Class
        End Class

        ''' <summary>
        ''' The group of options a subject belongs to; SemGrupo (0) for a subject every student takes.
        ''' </summary>
        Public Enum Grupo
            SemGrupo = 0
            LE1 = 1
            LE2 = 2
            LE3 = 3
        End Enum

        ''' <summary>
        ''' The curricular component of a subject's load. The first six keep the values of the enum Componente
        ''' of the school's own curricula.
        ''' </summary>
        Public Enum Componente
            Geral = 0
            Especifica = 1
            Opcoes = 2
            Cientifica = 3
            Sociocultural = 4
            TecnicaTecnologicaPratica = 5
            Instrumento
            PraticaArtistica
            PraticaArtisticaIniciacao
            PraticasArtisticasIntegradas
            ParteLectivaIntegralmentePresencial
            ClassesArtisticas
            Canto
            Libre
            OutrasOfertas
            FormacaoArtisticaEspecializada
            EnsinoArtistico
            ArtisticaHistorica
            ArtisticaEspecifica
            LinguasEstrangeiras
            Matematica
            CienciasSociaisHumanas
            CienciasFisicasNaturais
            ExpressoesTecnologias
            AtividadesComplementaresCurriculares
            DesenvolvimentoAprendizagensInterdisciplinares
            FormacaoGeralLingua
            FormacaoGeralHumanistica
            FormacaoGeralCiencias
            FormacaoGeralFisicoMotora
            CFAlin
            CFAlinl
            CFAlinll
            CFAlinlll
            Al_Art
            Al_Opc
            Com_Tec
            Tec_Esp
            Progressão
            Descriminacao
        End Enum

    End Class
End Namespace
