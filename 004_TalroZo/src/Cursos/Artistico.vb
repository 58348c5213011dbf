' Defines artistic-education courses as Curso subclasses, each exposing a shared Instance that is
' built once, the first time its class is used. Each constructor sets the identifying fields and
' then fills the discipline lists by calling ConstroiDisciplina with an ID, a three-value Double
' array, a Grupo and a Componente. Courses that build their own list finish with
' SetOrdemOnDisciplinasByIndex, so the sequence of add calls is exactly what that method receives.
' The basic Articulado/Supletivo courses build nothing themselves: they copy another course's
' Instance.DisciplinasArtistico into both of their lists, which forces that course to be
' constructed first. The Imports line lets members of ArtisticoDisciplinasHelper be named without
' qualification.
Imports InovarDal.ArtisticoDisciplinasHelper

Namespace Cursos

#Region "Cursos Basico"

    ''' <summary>
    ''' The Integrado third-cycle dance course. Only the four entries passed through
    ''' AddToDisciplinasAndArtistico are meant for DisciplinasArtistico, and
    ''' CursoBasicoDeDanca3CicloArticuladoSupletivo copies that list.
    ''' </summary>
    Public Class CursoBasicoDeDanca3Ciclo
        Inherits Curso

        ''' <summary>
        ''' The shared initializer runs before the type's first use, so this constructor runs once.
        ''' When another class's constructor reads Instance, this course is fully built before that
        ''' constructor continues.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeDanca3Ciclo

        ''' <summary>
        ''' Scalar fields are set first, disciplines are added next and ordering runs last; ordering
        ''' has to stay last because it can only see entries that are already in the list.
        ''' </summary>
        Sub New()
            Me.ID = 676
            Me.Nome = "Básico de Dança 3º Ciclo"
            Me.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            ' This is the only course here set to Integrado; every other class uses Articulado.
            Me.TipoEnsino = TipoEnsinoArtistico.Integrado
            ' The basic-level courses share this DecretoLei string, and the secondary courses
            ' share a different one.
            Me.DecretoLei = "Portaria n.º 223-A/2018"

            ' Inside this With block a bare .Add goes to Me.Disciplinas only. The
            ' Me.AddToDisciplinasAndArtistico calls below are fully qualified, so the With block
            ' does not redirect them.
            With Me.Disciplinas
                .Add(ConstroiDisciplina(168, New Double() {5, 5, 5}, Curso.Grupo.SemGrupo, Curso.Componente.ArtisticaEspecifica))
                .Add(ConstroiDisciplina(379, New Double() {5, 5, 5}, Curso.Grupo.SemGrupo, Curso.Componente.ArtisticaEspecifica))
                ' One LE1 entry (13) and four LE2 entries (14, 15, 16, 857) all carry {3, 3, 2}.
                ' The Grupo argument is therefore the only thing that separates the first language
                ' slot from the second.
                .Add(ConstroiDisciplina(13, New Double() {3, 3, 2}, Curso.Grupo.LE1, Curso.Componente.FormacaoGeralLingua))
                .Add(ConstroiDisciplina(14, New Double() {3, 3, 2}, Curso.Grupo.LE2, Curso.Componente.FormacaoGeralLingua))
                .Add(ConstroiDisciplina(15, New Double() {3, 3, 2}, Curso.Grupo.LE2, Curso.Componente.FormacaoGeralLingua))
                .Add(ConstroiDisciplina(16, New Double() {3, 3, 2}, Curso.Grupo.LE2, Curso.Componente.FormacaoGeralLingua))
                .Add(ConstroiDisciplina(857, New Double() {3, 3, 2}, Curso.Grupo.LE2, Curso.Componente.FormacaoGeralLingua))
                .Add(ConstroiDisciplina(29, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.FormacaoGeralHumanistica))
                .Add(ConstroiDisciplina(30, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.FormacaoGeralHumanistica))
                ' ID 1006 uses Componente.Geral, unlike the FormacaoGeral components around it,
                ' even though it sits in the same plain .Add run.
                .Add(ConstroiDisciplina(1006, New Double() {1, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
                .Add(ConstroiDisciplina(5, New Double() {5, 5, 5}, Curso.Grupo.SemGrupo, Curso.Componente.FormacaoGeralCiencias))
                .Add(ConstroiDisciplina(31, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.ArtisticaHistorica))
                .Add(ConstroiDisciplina(32, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.ArtisticaHistorica))
                .Add(ConstroiDisciplina(33, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.FormacaoGeralFisicoMotora))

                ' 302 and 503 carry {12, 14, 20}, the only arrays in this course that rise across
                ' the three positions. The 14 .Add calls before this one put 302 at index 14,
                ' counting from zero, when ordering runs, provided the base constructor leaves
                ' Disciplinas empty.
                Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(302, New Double() {12, 14, 20}, Curso.Grupo.SemGrupo, Curso.Componente.TecnicaTecnologicaPratica))
                Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(503, New Double() {12, 14, 20}, Curso.Grupo.SemGrupo, Curso.Componente.TecnicaTecnologicaPratica))
                Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(53, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.PraticasArtisticasIntegradas))
                ' 55 has a zero in its third position ({2, 2, 0}), while its neighbour 53 has {2,
                ' 2, 2}. The articulated dance course receives this entry, array included, through
                ' DisciplinasArtistico.
                Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(55, New Double() {2, 2, 0}, Curso.Grupo.SemGrupo, Curso.Componente.PraticasArtisticasIntegradas))
                ' 12 is added with a plain .Add after the artistic entries, so it reaches
                ' Disciplinas only and takes the last position (index 18 counting from zero, on
                ' the same empty-start assumption). Moving it earlier shifts the index of every
                ' entry after it.
                .Add(ConstroiDisciplina(12, New Double() {1, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.DesenvolvimentoAprendizagensInterdisciplinares))
            End With

            ' This runs after every add. Inserting a discipline anywhere above changes the
            ' position of each later entry.
            Me.SetOrdemOnDisciplinasByIndex()


        End Sub

    End Class

#End Region

#Region "Artisticos"

    ''' <summary>
    ''' This course defines no disciplines of its own. Only what CursoBasicoDeMusica2Ciclo holds in
    ''' DisciplinasArtistico reaches it, so edits to that course's artistic entries change this
    ''' course too.
    ''' </summary>
    Public Class CursoBasicoDeMusica2CicloArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeMusica2CicloArticuladoSupletivo

        Sub New()
            Me.ID = 669
            Me.Nome = "Básico de Música 2º Ciclo, Regime: Articulado / Supletivo"
            Me.Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 223-A/2018"

            ' Reading Instance makes CursoBasicoDeMusica2Ciclo finish its shared initialization
            ' first, so the source list is complete here. No SetOrdemOnDisciplinasByIndex call
            ' follows, so the entries arrive with whatever order values the source course gave
            ' them.
            Me.Disciplinas.AddRange(CursoBasicoDeMusica2Ciclo.Instance.DisciplinasArtistico)
            ' The same source list also feeds DisciplinasArtistico, so this course holds the same
            ' entries in the same sequence in both lists.
            Me.DisciplinasArtistico.AddRange(CursoBasicoDeMusica2Ciclo.Instance.DisciplinasArtistico)
        End Sub
    End Class

    ''' <summary>
    ''' The same copy pattern as the music course above, sourced from
    ''' CursoBasicoDeDanca2Ciclo.Instance and identified by ID 671.
    ''' </summary>
    Public Class CursoBasicoDeDanca2CicloArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeDanca2CicloArticuladoSupletivo

        Sub New()
            Me.ID = 671
            Me.Nome = "Básico de Dança 2º Ciclo, Regime: Articulado / Supletivo"
            Me.Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 223-A/2018"

            Me.Disciplinas.AddRange(CursoBasicoDeDanca2Ciclo.Instance.DisciplinasArtistico)
            Me.DisciplinasArtistico.AddRange(CursoBasicoDeDanca2Ciclo.Instance.DisciplinasArtistico)
        End Sub
    End Class

    ''' <summary>
    ''' The same copy pattern, sourced from CursoBasicoDeCantoGregoriano2Ciclo.Instance.
    ''' </summary>
    Public Class CursoBasicoDeCantoGregoriano2CicloArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeCantoGregoriano2CicloArticuladoSupletivo

        Sub New()
            Me.ID = 673
            Me.Nome = "Básico de Canto Gregoriano 2º Ciclo, Regime: Articulado / Supletivo"
            Me.Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 223-A/2018"

            Me.Disciplinas.AddRange(CursoBasicoDeCantoGregoriano2Ciclo.Instance.DisciplinasArtistico)
            Me.DisciplinasArtistico.AddRange(CursoBasicoDeCantoGregoriano2Ciclo.Instance.DisciplinasArtistico)
        End Sub
    End Class

    ''' <summary>
    ''' The same copy pattern for the third cycle, sourced from CursoBasicoDeMusica3Ciclo.Instance.
    ''' </summary>
    Public Class CursoBasicoDeMusica3CicloArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeMusica3CicloArticuladoSupletivo

        Sub New()
            Me.ID = 675
            Me.Nome = "Básico de Música 3º Ciclo, Regime: Articulado / Supletivo"
            Me.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 223-A/2018"

            Me.Disciplinas.AddRange(CursoBasicoDeMusica3Ciclo.Instance.DisciplinasArtistico)
            Me.DisciplinasArtistico.AddRange(CursoBasicoDeMusica3Ciclo.Instance.DisciplinasArtistico)
        End Sub
    End Class

    ''' <summary>
    ''' The same copy pattern, sourced from CursoBasicoDeCantoGregoriano3Ciclo.Instance.
    ''' </summary>
    Public Class CursoBasicoDeCantoGregoriano3CicloArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeCantoGregoriano3CicloArticuladoSupletivo

        Sub New()
            Me.ID = 680
            Me.Nome = "Básico de Canto Gregoriano 3º Ciclo, Regime: Articulado / Supletivo"
            Me.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 223-A/2018"

            Me.Disciplinas.AddRange(CursoBasicoDeCantoGregoriano3Ciclo.Instance.DisciplinasArtistico)
            Me.DisciplinasArtistico.AddRange(CursoBasicoDeCantoGregoriano3Ciclo.Instance.DisciplinasArtistico)
        End Sub
    End Class

    ''' <summary>
    ''' Sourced from CursoBasicoDeDanca3Ciclo above. If AddToDisciplinasAndArtistico puts each of
    ''' its arguments into DisciplinasArtistico, this course gets exactly 302, 503, 53 and 55, and
    ''' none of the entries that course added with plain .Add.
    ''' </summary>
    Public Class CursoBasicoDeDanca3CicloArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeDanca3CicloArticuladoSupletivo

        Sub New()
            Me.ID = 678
            Me.Nome = "Básico de Dança 3º Ciclo, Regime: Articulado / Supletivo"
            Me.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 223-A/2018"

            Me.Disciplinas.AddRange(CursoBasicoDeDanca3Ciclo.Instance.DisciplinasArtistico)
            Me.DisciplinasArtistico.AddRange(CursoBasicoDeDanca3Ciclo.Instance.DisciplinasArtistico)
        End Sub
    End Class

    ''' <summary>
    ''' All 40 entries go through AddToDisciplinasAndArtistico, so, unlike the basic dance course,
    ''' no discipline is kept out of the artistic list. Instrument and ensemble IDs are read from
    ''' named members through .ID instead of being written as literal numbers.
    ''' </summary>
    Public Class CursoSecundarioMusicaArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoSecundarioMusicaArticuladoSupletivo

        Sub New()
            Me.ID = 681
            Me.Nome = "Secundário de Música, Regime: Articulado/Supletivo"
            Me.Nivel = NivelEnsinoAN.EnsinoSecundario
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 229-A/2018"

            ' The first three entries (216, 47, 312) and their arrays are repeated in the Canto
            ' and Canto Gregoriano courses below, and 216 also opens the Dança course. The
            ' trailing comments give the discipline names behind the numeric IDs.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(216, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))              'Português
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(47, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))               'Estudo de Uma Língua Estrangeira 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(312, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))              'Canto Coral 
            ' There are 27 instrument entries, each {2, 2, 2} with Componente.Especifica and
            ' SemGrupo. Every one of them is added, so these arguments do not express choosing a
            ' single instrument.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Acordeao.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))    'Acordeão 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Alaude.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))     'Alaúde 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Bandolim.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))   'Bandolim 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Bateria.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))    'Bateria 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Clarinete.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))   'Clarinete 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Clavicordio.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica)) 'Clavicórdio 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Contrabaixo.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))  'Contrabaixo 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Cravo.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))       'Cravo
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Fagote.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))      'Fagote
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_FlautaBisel.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica)) 'Flauta de Bisel 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Flauta.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))       'Flauta Transversal 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_GuitarraClassica.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))    'Guitarra Clássica 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_GuitarraPortuguesa.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))  'Guitarra Portuguesa 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Harpa.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))       'Harpa
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Oboe.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))        'Oboé
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Orgao.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))       'Órgão 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Percussao.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))     'Percussão 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Piano.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))        'Piano 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Saxofone.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))     'Saxofone 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Trombone.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))     'Trombone 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Trompa.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))       'Trompa 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Trompete.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))     'Trompete 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tuba.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))         'Tuba 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_ViolaDaGamba.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica)) 'Viola da Gamba 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Violeta.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))     'Violeta
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Violino.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))      'Violino 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Violoncelo.ID, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Especifica))   'Violoncelo 
            ' 317 and 408 return to Componente.Geral after the instrument block. Because 3 + 27
            ' entries precede them, they sit at indexes 30 and 31, counting from zero, when
            ' ordering runs.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(317, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))            'Formação Musical 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(408, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))            'Projeto Artistico 
            'A escolher Uma
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(ClassesConjunto_Coro.ID, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Opcoes))             'Coro
            ' Coro, this entry and Orquestra are the only entries in this course with
            ' Componente.Opcoes. That component is what sets the one-of-three ensemble group
            ' apart, since all three share {3, 3, 3}.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(ClassesConjunto_MusicaCamara.ID, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Opcoes))     'Musica de Câmara
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(ClassesConjunto_Orquestra.ID, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Opcoes))        'Orquestra
            'A escolher Uma
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(410, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))              'Informática
            ' Informática and the keyboard entries all share {0, 1, 1} and Componente.Cientifica,
            ' and Grupo stays SemGrupo. The choose-one rule in the comment above is therefore not
            ' carried by any argument.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(309, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))              'Instrumento de Tecla
            ' The keyboard variants use separate Inst_Tecla_ members, distinct from the
            ' Inst_Orgao, Inst_Piano and Inst_Cravo entries in the instrument block, and they
            ' carry different arrays.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Orgao.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))          'Instrumento de Tecla - Órgão 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Piano.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))         'Instrumento de Tecla - Piano 
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Cravo.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))         'Instrumento de Tecla - Cravo 

            ' This runs after the last keyboard entry, so Inst_Tecla_Cravo receives the final
            ' position, index 39 counting from zero.
            Me.SetOrdemOnDisciplinasByIndex()
        End Sub
    End Class

    ''' <summary>
    ''' This course has six entries and none marked Opcoes, so it has no choose-one set. Each
    ''' ConstroiDisciplina call takes its own array and component, so ID 503 carries {10, 10, 10}
    ''' here but {12, 14, 20} in the basic dance course. Likewise, 53 is Geral here but
    ''' PraticasArtisticasIntegradas there.
    ''' </summary>
    Public Class CursoSecundarioDancaArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoSecundarioDancaArticuladoSupletivo

        Sub New()
            Me.ID = 682
            Me.Nome = "Secundário de Dança, Regime: Articulado/Supletivo"
            Me.Nivel = NivelEnsinoAN.EnsinoSecundario
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 229-A/2018"

            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(216, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(53, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(57, New Double() {10, 10, 10}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(503, New Double() {10, 10, 10}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            ' 408 and 409 start with 0 in the first position, like the {0, 1, 1} entries of the
            ' music course. The two entries above them keep the same value in all three positions.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(408, New Double() {0, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(409, New Double() {0, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.SetOrdemOnDisciplinasByIndex()
        End Sub
    End Class

    ''' <summary>
    ''' This course has 15 entries, with two choose-one sets marked only by the source comments.
    ''' </summary>
    Public Class CursoSecundarioCantoArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoSecundarioCantoArticuladoSupletivo

        Sub New()
            Me.ID = 683
            Me.Nome = "Secundário de Canto, Regime: Articulado/Supletivo"
            Me.Nivel = NivelEnsinoAN.EnsinoSecundario
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 229-A/2018"

            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(216, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))              'Português
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(47, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))               'Estudo de Uma Língua Estrangeira
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(312, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            ' 313 takes the slot that the instrument block fills in the music course; it follows
            ' the same three opening entries.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(313, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            'A Escolher Uma
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(ClassesConjunto_Coro.ID, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Opcoes))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(ClassesConjunto_MusicaCamara.ID, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Opcoes))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(ClassesConjunto_Orquestra.ID, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Opcoes))
            ' ID 15 here is Cientifica with {4, 4, 4}. The basic dance course passes 15 as an LE2
            ' language entry with {3, 3, 2}. Each course builds its own entry from the arguments
            ' it passes.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(15, New Double() {4, 4, 4}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(504, New Double() {4, 4, 4}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            ' 505 and 506 share {0, 1, 1} and Cientifica with the keyboard trio that follows. From
            ' these arguments alone, the keyboard choice cannot be told apart from these entries.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(505, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(506, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            'A Escolher Uma
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Orgao.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Piano.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Cravo.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))

            ' 507 comes after the keyboard trio, so its position follows all three even though it
            ' is not one of the choices: index 14, counting from zero.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(507, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.SetOrdemOnDisciplinasByIndex()
        End Sub
    End Class

    ''' <summary>
    ''' This course has 11 entries. Its ensemble choice offers only Coro and Música de Câmara, with
    ''' no Orquestra entry, and 314 takes the slot that 313 fills in the Canto course.
    ''' </summary>
    Public Class CursoSecundarioCantoGregorianoArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoSecundarioCantoGregorianoArticuladoSupletivo

        Sub New()
            Me.ID = 684
            Me.Nome = "Secundário de Canto Gregoriano, Regime: Articulado/Supletivo"
            Me.Nivel = NivelEnsinoAN.EnsinoSecundario
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 229-A/2018"

            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(216, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(47, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(312, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(314, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            'A escolher Uma
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(ClassesConjunto_Coro.ID, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Opcoes))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(ClassesConjunto_MusicaCamara.ID, New Double() {3, 3, 3}, Curso.Grupo.SemGrupo, Curso.Componente.Opcoes))
            ' 501 returns to Componente.Geral between the two choose-one sets. Anything that reads
            ' this list by index therefore meets Geral, Opcoes, Geral and Cientifica runs in that
            ' sequence.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(501, New Double() {2, 2, 2}, Curso.Grupo.SemGrupo, Curso.Componente.Geral))
            'A escolher Uma
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Orgao.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Piano.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(Inst_Tecla_Cravo.ID, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            ' 508 follows the keyboard trio with the same {0, 1, 1} array, giving it index 10,
            ' counting from zero, once ordering runs.
            Me.AddToDisciplinasAndArtistico(ConstroiDisciplina(508, New Double() {0, 1, 1}, Curso.Grupo.SemGrupo, Curso.Componente.Cientifica))
            ' As in the other secondary courses, ordering is the last step, so appending an entry
            ' after this call would leave it outside the sequence this method sets.
            Me.SetOrdemOnDisciplinasByIndex()
        End Sub
    End Class

#End Region


End Namespace
