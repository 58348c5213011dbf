' Defines artistic basic-education courses as Curso subclasses, each exposing one shared Instance
' whose constructor sets the identity fields and fills the subject lists. Each subject is built by
' ConstroiDisciplina from a subject ID, an array of per-year values and a Componente category. The
' integrated first-cycle courses add general subjects straight to Disciplinas and artistic ones
' through AddToDisciplinasAndArtistico, then run SetOrdemOnDisciplinasByIndex. The
' articulated/supletivo variants build no entries of their own: they copy the integrated course's
' DisciplinasArtistico, so reading that course's Instance constructs it first. The 2012
' second-cycle course fills Disciplinas and DisciplinasArtistico by hand, with two-entry value
' arrays.
Imports InovarDal

Namespace Cursos
    ''' <summary>
    ''' Integrated first-cycle music course: the general curriculum plus the full set of artistic
    ''' subjects, with the artistic part reused by CursoBasicoDeMusica1CicloArticuladoSupletivo.
    ''' </summary>
    Public Class CursoBasicoDeMusica1Ciclo

        Inherits Curso
        ''' <summary>
        ''' Shared field initialised once, when the class's shared members are first used; every
        ''' consumer, the supletivo course included, reads this same object.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeMusica1Ciclo

        ''' <summary>
        ''' The order of the Add calls below matters: it fixes each entry's position in Disciplinas,
        ''' which the final SetOrdemOnDisciplinasByIndex call works from.
        ''' </summary>
        Sub New()
            ID = 664
            Nome = "Básico de Música 1º Ciclo"
            Nivel = NivelEnsinoAN.PrimeiroCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = TipoEnsinoArtistico.Integrado
            DecretoLei = "Portaria n.º 223-A/2018"
            ' Every value array in this course has four entries, one per year of the first cycle;
            ' the Double type allows fractional values such as the 1.5 used for Geometria.
            Disciplinas.Add(ConstroiDisciplina(168, New Double() {7, 7, 7, 7}, Componente.Geral)) 'Português
            Disciplinas.Add(ConstroiDisciplina(379, New Double() {7, 7, 7, 7}, Componente.Geral)) 'Matemática
            ' The zeros make the first two years carry no load for this subject, so {0, 0, 2, 2}
            ' only counts from the third year on.
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {0, 0, 2, 2}, Componente.Geral)) 'Estudo Acompanhado
            Disciplinas.Add(ConstroiDisciplina(5, New Double() {7, 7, 7, 7}, Componente.Especifica)) 'Classes de Conjunto I, II, III, IV
            Disciplinas.Add(ConstroiDisciplina(6, New Double() {3, 3, 3, 3}, Componente.Especifica)) 'Classes de Instrumento I, II, II, IV
            Disciplinas.Add(ConstroiDisciplina(1020, New Double() {5, 5, 5, 5}, Componente.Sociocultural))
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {5, 5, 5, 5}, Componente.Cientifica)) 'Ciências da Natureza
            ' Fractional per-year value: 1.5 in each of the four years, a total of 6 across the
            ' cycle.
            Disciplinas.Add(ConstroiDisciplina(381, New Double() {1.5, 1.5, 1.5, 1.5}, Componente.Geral)) 'Oferta complementar - Geometria

            ' From here on entries go through AddToDisciplinasAndArtistico rather than
            ' Disciplinas.Add; only entries added this way reach DisciplinasArtistico, which is
            ' the list the supletivo course copies.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(47, New Double() {1, 1, 1, 1}, Componente.PraticaArtisticaIniciacao)) 'Iniciação ao Instrumento (Canto)

            ' The subject IDs here come from ArtisticoDisciplinasHelper instead of literals, so
            ' they follow whatever ID the helper defines for each ensemble or instrument.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.ClassesConjunto.ID, New Double() {2, 2, 2, 2}, Componente.ParteLectivaIntegralmentePresencial)) 'Classes de Conjunto
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.ClassesConjunto_Coro.ID, New Double() {2, 2, 2, 2}, Componente.ParteLectivaIntegralmentePresencial)) 'Classes de Conjunto: Coro
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.ClassesConjunto_MusicaCamara.ID, New Double() {2, 2, 2, 2}, Componente.ParteLectivaIntegralmentePresencial)) 'Classes de Conjunto: Música de Câmara
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.ClassesConjunto_Orquestra.ID, New Double() {2, 2, 2, 2}, Componente.ParteLectivaIntegralmentePresencial)) 'Classes de Conjunto: Orquestra
            ' Each instrument is a separate entry with the same {2, 2, 2, 2} values and the
            ' PraticaArtistica component, so adding an instrument means one more line in this
            ' block, with a matching ArtisticoDisciplinasHelper member.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Acordeao.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Acordeão
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Alaude.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Alaúde
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Bandolim.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Bandolim
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Bateria.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Bateria
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Clarinete.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Clarinete
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Clavicordio.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Clavicórdio
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Contrabaixo.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Contrabaixo
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Cravo.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Cravo
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Fagote.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Fagote
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_FlautaBisel.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Flauta de bisel
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Flauta.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Flauta transversal
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_GuitarraClassica.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Guitarra clássica
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_GuitarraPortuguesa.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Guitarra portuguesa
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Harpa.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Harpa
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Oboe.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Oboé
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Orgao.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Órgão
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Percussao.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Percussão
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Piano.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Piano
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Saxofone.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Saxofone
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Trombone.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Trombone
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Trompa.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Trompa
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Trompete.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Trompete
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Tuba.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Tuba
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_ViolaDaGamba.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Viola da Gamba
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Violeta.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Violeta
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Violino.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Violino
            AddToDisciplinasAndArtistico(ConstroiDisciplina(ArtisticoDisciplinasHelper.Inst_Violoncelo.ID, New Double() {2, 2, 2, 2}, Componente.PraticaArtistica)) 'Instrumento Violoncelo

            ' Área Livre goes only to Disciplinas, so it is not copied into the supletivo course,
            ' and it is added last so it takes the final position.
            Disciplinas.Add(ConstroiDisciplina(12, New Double() {1, 1, 1, 1}, Componente.Libre)) 'Área Livre

            ' Must stay after the last Add so that every entry, Área Livre included, is covered;
            ' moving an Add line above changes the index that entry is given.
            SetOrdemOnDisciplinasByIndex()

        End Sub

    End Class


    ''' <summary>
    ''' Integrated first-cycle dance course. Its general block repeats the music course's entries
    ''' and values, and its artistic part is three dance subjects, reused by
    ''' CursoBasicoDeDanca1CicloArticuladoSupletivo.
    ''' </summary>
    Public Class CursoBasicoDeDanca1Ciclo

        Inherits Curso
        ''' <summary>
        ''' Single shared instance, built on first access; the dance supletivo constructor reads it.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeDanca1Ciclo

        ''' <summary>
        ''' Same construction sequence as the music course: general subjects first, then the
        ''' artistic ones, then Área Livre, then the ordering pass.
        ''' </summary>
        Sub New()
            ID = 666
            Nome = "Básico de Dança 1º Ciclo"
            Nivel = NivelEnsinoAN.PrimeiroCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = TipoEnsinoArtistico.Integrado
            DecretoLei = "Portaria n.º 223-A/2018"
            Disciplinas.Add(ConstroiDisciplina(168, New Double() {7, 7, 7, 7}, Componente.Geral)) 'Português
            Disciplinas.Add(ConstroiDisciplina(379, New Double() {7, 7, 7, 7}, Componente.Geral)) 'Matemática
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {0, 0, 2, 2}, Componente.Geral)) 'Estudo Acompanhado
            Disciplinas.Add(ConstroiDisciplina(5, New Double() {7, 7, 7, 7}, Componente.Especifica)) 'Classes de Conjunto I, II, III, IV
            Disciplinas.Add(ConstroiDisciplina(6, New Double() {3, 3, 3, 3}, Componente.Especifica)) 'Classes de Instrumento I, II, II, IV
            Disciplinas.Add(ConstroiDisciplina(1020, New Double() {5, 5, 5, 5}, Componente.Sociocultural))
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {5, 5, 5, 5}, Componente.Cientifica)) 'Ciências da Natureza
            Disciplinas.Add(ConstroiDisciplina(381, New Double() {1.5, 1.5, 1.5, 1.5}, Componente.Geral)) 'Oferta complementar - Geometria

            ' The three dance subjects carry 10 in each of the four years, so each totals 40 over
            ' the cycle; being added through AddToDisciplinasAndArtistico, they make up the whole
            ' artistic list the supletivo course copies.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(302, New Double() {10, 10, 10, 10}, Componente.TecnicaTecnologicaPratica)) 'Iniciação Coreográfica I, II, III, IV
            AddToDisciplinasAndArtistico(ConstroiDisciplina(503, New Double() {10, 10, 10, 10}, Componente.TecnicaTecnologicaPratica)) 'Técnicas de Dança Clássica I, II, III, IV
            AddToDisciplinasAndArtistico(ConstroiDisciplina(284, New Double() {10, 10, 10, 10}, Componente.TecnicaTecnologicaPratica)) 'Técnicas de Dança Contemporânea I, II, III, IV

            ' Added with Disciplinas.Add only, so Área Livre stays out of the artistic list and
            ' out of the supletivo copy.
            Disciplinas.Add(ConstroiDisciplina(12, New Double() {1, 1, 1, 1}, Componente.Libre)) 'Área Livre

            ' Placed after the final Add so that all entries added above are covered.
            SetOrdemOnDisciplinasByIndex()

        End Sub

    End Class

#Region " Cursos Supletivos do Artistico"

    ''' <summary>
    ''' Articulated/supletivo music variant: same level, area and legal reference as the integrated
    ''' course, but TipoEnsino is Articulado and only the artistic subjects are taken over.
    ''' </summary>
    Public Class CursoBasicoDeMusica1CicloArticuladoSupletivo

        Inherits Curso
        ''' <summary>
        ''' Building this instance runs the constructor below, which in turn touches
        ''' CursoBasicoDeMusica1Ciclo.Instance and so makes that course exist first.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeMusica1CicloArticuladoSupletivo

        ''' <summary>
        ''' Nothing is built here with ConstroiDisciplina; both lists come from the integrated
        ''' course, so a change to its artistic entries shows up here as well.
        ''' </summary>
        Sub New()
            ID = 665
            Nome = "Básico de Música 1º Ciclo, Regime: Articulado / Supletivo"
            Nivel = NivelEnsinoAN.PrimeiroCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = TipoEnsinoArtistico.Articulado
            DecretoLei = "Portaria n.º 223-A/2018"

            ' Fills Disciplinas with the artistic entries only; the general subjects and Área
            ' Livre of the integrated course are left out.
            Disciplinas.AddRange(CursoBasicoDeMusica1Ciclo.Instance.DisciplinasArtistico)

            ' The same source list is copied into DisciplinasArtistico too, so both lists of this
            ' course hold identical entries in the same order.
            DisciplinasArtistico.AddRange(CursoBasicoDeMusica1Ciclo.Instance.DisciplinasArtistico)

        End Sub

    End Class

    ''' <summary>
    ''' Articulated/supletivo dance variant, built the same way as the music one from
    ''' CursoBasicoDeDanca1Ciclo.
    ''' </summary>
    Public Class CursoBasicoDeDanca1CicloArticuladoSupletivo

        Inherits Curso
        ''' <summary>
        ''' Constructing this instance first constructs CursoBasicoDeDanca1Ciclo.Instance, through
        ''' the reads in the constructor.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeDanca1CicloArticuladoSupletivo

        Sub New()
            ID = 667
            Nome = "Básico de Dança 1º Ciclo, Regime: Articulado / Supletivo"
            Nivel = NivelEnsinoAN.PrimeiroCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = TipoEnsinoArtistico.Articulado
            DecretoLei = "Portaria n.º 223-A/2018"

            ' Takes the three dance subjects from the integrated course as the whole of
            ' Disciplinas.
            Disciplinas.AddRange(CursoBasicoDeDanca1Ciclo.Instance.DisciplinasArtistico)

            ' DisciplinasArtistico receives the same three entries, keeping both lists identical.
            DisciplinasArtistico.AddRange(CursoBasicoDeDanca1Ciclo.Instance.DisciplinasArtistico)

        End Sub

    End Class
#End Region

    ''' <summary>
    ''' Second-cycle music course under the 2012 ordinance, derived from CursoArtisticoAntigoBase
    ''' rather than Curso; it fills both subject lists by hand and does not use
    ''' AddToDisciplinasAndArtistico.
    ''' </summary>
    Public Class CursoBasicoDeMusica2Ciclo_225_2012

        Inherits CursoArtisticoAntigoBase
        ''' <summary>
        ''' Single shared instance created on first access of the class's shared members.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeMusica2Ciclo_225_2012

        ''' <summary>
        ''' Disciplinas gets the full curriculum, instruments included; DisciplinasArtistico then
        ''' gets a second, separately built series of the instrument and artistic-class entries.
        ''' </summary>
        Sub New()
            ID = 605
            Nome = "Básico de Música 2º Ciclo"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = TipoEnsinoArtistico.Integrado
            DecretoLei = "Portaria n.º 225/2012"
            ' Value arrays here have two entries, one per year of the second cycle; for example
            ' {6, 6} gives Português 6 in each year, 12 over the cycle.
            Disciplinas.Add(ConstroiDisciplina(168, New Double() {6, 6}, Componente.Geral)) 'Português
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3}, Componente.Geral)) ' Estudo Acompanhado
            Disciplinas.Add(ConstroiDisciplina(36, New Double() {3, 3}, Componente.Geral)) 'Língua Estrangeira II
            Disciplinas.Add(ConstroiDisciplina(5, New Double() {6, 6}, Componente.Especifica)) 'Classes de Conjunto
            Disciplinas.Add(ConstroiDisciplina(31, New Double() {3, 3}, Componente.Especifica)) 'Área Vocacional de Instrumento
            ' Its own Componente, Opcoes, keeps this entry apart from the instrument and class
            ' groups that follow.
            Disciplinas.Add(ConstroiDisciplina(33, New Double() {2, 2}, Componente.Opcoes)) 'Atividades de Enriquecimento A/B
            ' Canto has its own Componente and, unlike the instruments, is not repeated in
            ' DisciplinasArtistico below.
            Disciplinas.Add(ConstroiDisciplina(47, New Double() {3, 3}, Componente.Canto)) 'Canto
            ' The instrument entries run on consecutive IDs from 1020 to 1046, all with {2, 2} and
            ' Componente.Instrumento; the same IDs, values and components are repeated in the
            ' DisciplinasArtistico block.
            Disciplinas.Add(ConstroiDisciplina(1020, New Double() {2, 2}, Componente.Instrumento)) 'Acordeão - IA-0102
            Disciplinas.Add(ConstroiDisciplina(1021, New Double() {2, 2}, Componente.Instrumento)) 'Alaúde - IA-0112
            Disciplinas.Add(ConstroiDisciplina(1022, New Double() {2, 2}, Componente.Instrumento)) 'Bandolim - IA-0143
            Disciplinas.Add(ConstroiDisciplina(1023, New Double() {2, 2}, Componente.Instrumento)) 'Bateria - IA-0193
            Disciplinas.Add(ConstroiDisciplina(1024, New Double() {2, 2}, Componente.Instrumento)) 'Clarinete - IA-0202
            Disciplinas.Add(ConstroiDisciplina(1025, New Double() {2, 2}, Componente.Instrumento)) 'Clavicórdio - IA-0212
            Disciplinas.Add(ConstroiDisciplina(1026, New Double() {2, 2}, Componente.Instrumento)) 'Contrabaixo - IA-0182
            Disciplinas.Add(ConstroiDisciplina(1027, New Double() {2, 2}, Componente.Instrumento)) 'Cravo - IA-0242
            Disciplinas.Add(ConstroiDisciplina(1028, New Double() {2, 2}, Componente.Instrumento)) 'Fagote - IA-0282
            Disciplinas.Add(ConstroiDisciplina(1029, New Double() {2, 2}, Componente.Instrumento)) 'Flauta de Bisel - IA-0303
            Disciplinas.Add(ConstroiDisciplina(1030, New Double() {2, 2}, Componente.Instrumento)) 'Flauta Transversal - IA-0293
            Disciplinas.Add(ConstroiDisciplina(1031, New Double() {2, 2}, Componente.Instrumento)) 'Guitarra Clássica - IA-0352
            Disciplinas.Add(ConstroiDisciplina(1032, New Double() {2, 2}, Componente.Instrumento)) 'Guitarra portuguesa - IA-0055
            Disciplinas.Add(ConstroiDisciplina(1033, New Double() {2, 2}, Componente.Instrumento)) 'Harpa - IA-0363
            Disciplinas.Add(ConstroiDisciplina(1034, New Double() {2, 2}, Componente.Instrumento)) 'Oboé - IA-0443
            Disciplinas.Add(ConstroiDisciplina(1035, New Double() {2, 2}, Componente.Instrumento)) 'Órgão - IA-0463
            Disciplinas.Add(ConstroiDisciplina(1036, New Double() {2, 2}, Componente.Instrumento)) 'Percussão - IA-0483
            Disciplinas.Add(ConstroiDisciplina(1037, New Double() {2, 2}, Componente.Instrumento)) 'Piano - IA-0551
            Disciplinas.Add(ConstroiDisciplina(1038, New Double() {2, 2}, Componente.Instrumento)) 'Saxofone - IA-0503
            Disciplinas.Add(ConstroiDisciplina(1039, New Double() {2, 2}, Componente.Instrumento)) 'Tuba - IA-0673
            Disciplinas.Add(ConstroiDisciplina(1040, New Double() {2, 2}, Componente.Instrumento)) 'Trombone - IA-0613
            Disciplinas.Add(ConstroiDisciplina(1041, New Double() {2, 2}, Componente.Instrumento)) 'Trompa - IA-0623
            Disciplinas.Add(ConstroiDisciplina(1042, New Double() {2, 2}, Componente.Instrumento)) 'Trompete - IA-0633
            Disciplinas.Add(ConstroiDisciplina(1043, New Double() {2, 2}, Componente.Instrumento)) 'Viola da gamba - IA-0572
            Disciplinas.Add(ConstroiDisciplina(1044, New Double() {2, 2}, Componente.Instrumento)) 'Violeta - IA-0562
            Disciplinas.Add(ConstroiDisciplina(1045, New Double() {2, 2}, Componente.Instrumento)) 'Violino - IA-0523
            Disciplinas.Add(ConstroiDisciplina(1046, New Double() {2, 2}, Componente.Instrumento)) 'Violoncelo - IA-0542
            ' Artistic-class entries use IDs 1105, 1106 and 1108 with
            ' Componente.ClassesArtisticas; these three are also repeated in DisciplinasArtistico.
            Disciplinas.Add(ConstroiDisciplina(1105, New Double() {2, 2}, Componente.ClassesArtisticas)) 'Dança: Classes de Dança Clássica e/ou Contemporânea - IA-0773
            Disciplinas.Add(ConstroiDisciplina(1106, New Double() {2, 2}, Componente.ClassesArtisticas)) 'Canto: Classes de repertório variado - IA-0043
            Disciplinas.Add(ConstroiDisciplina(1108, New Double() {2, 2}, Componente.ClassesArtisticas)) 'Dança: Iniciação coreográfica - IA-0885
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {3, 3}, Componente.Cientifica)) 'Ciências Naturais
            ' Área Livre closes Disciplinas with 1 per year and is not repeated in the artistic
            ' list.
            Disciplinas.Add(ConstroiDisciplina(12, New Double() {1, 1}, Componente.Libre)) 'Área Livre

            ' This block repeats, line for line, the instrument and class entries of Disciplinas
            ' with fresh ConstroiDisciplina calls; any change to an ID, a value or a component
            ' above has to be made here too, or the two lists drift apart.
            DisciplinasArtistico.Add(ConstroiDisciplina(1020, New Double() {2, 2}, Componente.Instrumento)) 'Acordeão - IA-0102
            DisciplinasArtistico.Add(ConstroiDisciplina(1021, New Double() {2, 2}, Componente.Instrumento)) 'Alaúde - IA-0112
            DisciplinasArtistico.Add(ConstroiDisciplina(1022, New Double() {2, 2}, Componente.Instrumento)) 'Bandolim - IA-0143
            DisciplinasArtistico.Add(ConstroiDisciplina(1023, New Double() {2, 2}, Componente.Instrumento)) 'Bateria - IA-0193
            DisciplinasArtistico.Add(ConstroiDisciplina(1024, New Double() {2, 2}, Componente.Instrumento)) 'Clarinete - IA-0202
            DisciplinasArtistico.Add(ConstroiDisciplina(1025, New Double() {2, 2}, Componente.Instrumento)) 'Clavicórdio - IA-0212
            DisciplinasArtistico.Add(ConstroiDisciplina(1026, New Double() {2, 2}, Componente.Instrumento)) 'Contrabaixo - IA-0182
            DisciplinasArtistico.Add(ConstroiDisciplina(1027, New Double() {2, 2}, Componente.Instrumento)) 'Cravo - IA-0242
            DisciplinasArtistico.Add(ConstroiDisciplina(1028, New Double() {2, 2}, Componente.Instrumento)) 'Fagote - IA-0282
            DisciplinasArtistico.Add(ConstroiDisciplina(1029, New Double() {2, 2}, Componente.Instrumento)) 'Flauta de Bisel - IA-0303
            DisciplinasArtistico.Add(ConstroiDisciplina(1030, New Double() {2, 2}, Componente.Instrumento)) 'Flauta Transversal - IA-0293
            DisciplinasArtistico.Add(ConstroiDisciplina(1031, New Double() {2, 2}, Componente.Instrumento)) 'Guitarra Clássica - IA-0352
            DisciplinasArtistico.Add(ConstroiDisciplina(1032, New Double() {2, 2}, Componente.Instrumento)) 'Guitarra portuguesa - IA-0055
            DisciplinasArtistico.Add(ConstroiDisciplina(1033, New Double() {2, 2}, Componente.Instrumento)) 'Harpa - IA-0363
            DisciplinasArtistico.Add(ConstroiDisciplina(1034, New Double() {2, 2}, Componente.Instrumento)) 'Oboé - IA-0443
            DisciplinasArtistico.Add(ConstroiDisciplina(1035, New Double() {2, 2}, Componente.Instrumento)) 'Órgão - IA-0463
            DisciplinasArtistico.Add(ConstroiDisciplina(1036, New Double() {2, 2}, Componente.Instrumento)) 'Percussão - IA-0483
            DisciplinasArtistico.Add(ConstroiDisciplina(1037, New Double() {2, 2}, Componente.Instrumento)) 'Piano - IA-0551
            DisciplinasArtistico.Add(ConstroiDisciplina(1038, New Double() {2, 2}, Componente.Instrumento)) 'Saxofone - IA-0503
            DisciplinasArtistico.Add(ConstroiDisciplina(1039, New Double() {2, 2}, Componente.Instrumento)) 'Tuba - IA-0673
            DisciplinasArtistico.Add(ConstroiDisciplina(1040, New Double() {2, 2}, Componente.Instrumento)) 'Trombone - IA-0613
            DisciplinasArtistico.Add(ConstroiDisciplina(1041, New Double() {2, 2}, Componente.Instrumento)) 'Trompa - IA-0623
            DisciplinasArtistico.Add(ConstroiDisciplina(1042, New Double() {2, 2}, Componente.Instrumento)) 'Trompete - IA-0633
            DisciplinasArtistico.Add(ConstroiDisciplina(1043, New Double() {2, 2}, Componente.Instrumento)) 'Viola da gamba - IA-0572
            DisciplinasArtistico.Add(ConstroiDisciplina(1044, New Double() {2, 2}, Componente.Instrumento)) 'Violeta - IA-0562
            DisciplinasArtistico.Add(ConstroiDisciplina(1045, New Double() {2, 2}, Componente.Instrumento)) 'Violino - IA-0523
            DisciplinasArtistico.Add(ConstroiDisciplina(1046, New Double() {2, 2}, Componente.Instrumento)) 'Violoncelo - IA-0542
            ' Same three artistic classes as in Disciplinas, in the same order, so both lists end
            ' with the class entries.
            DisciplinasArtistico.Add(ConstroiDisciplina(1105, New Double() {2, 2}, Componente.ClassesArtisticas)) 'Dança: Classes de Dança Clássica e/ou Contemporânea - IA-0773
            DisciplinasArtistico.Add(ConstroiDisciplina(1106, New Double() {2, 2}, Componente.ClassesArtisticas)) 'Canto: Classes de repertório variado - IA-0043
            DisciplinasArtistico.Add(ConstroiDisciplina(1108, New Double() {2, 2}, Componente.ClassesArtisticas)) 'Dança: Iniciação coreográfica - IA-0885

        End Sub

    End Class

End Namespace
