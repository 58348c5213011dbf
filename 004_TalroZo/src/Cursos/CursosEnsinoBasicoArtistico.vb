' Two third-cycle integrated artistic courses are declared here, each as a Curso subclass. Each
' constructor sets the identifying properties and then builds the discipline list in a fixed
' order. General-curriculum entries go straight into Disciplinas, while the specialised artistic
' entries pass through AddToDisciplinasAndArtistico; both kinds are built by ConstroiDisciplina
' from a discipline ID, a three-value Double array and named Grupo and Componente arguments. Each
' constructor ends with SetOrdemOnDisciplinasByIndex, so the order of the add calls above it is
' part of the course data. Each class exposes a Shared Instance that is created when its shared
' fields are initialised.
Namespace Cursos


    'Processsamento - Basico - Musica - 3o Ciclo (Artistico, Integrado)
    Public Class CursoBasicoDeMusica3Ciclo : Inherits Curso

        ''' <summary>
        ''' Initialised with a new object, so the whole list-building constructor runs once when
        ''' this class's shared fields are initialised. New stays Public, so callers can still
        ''' construct further instances apart from this one.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeMusica3Ciclo

        ''' <summary>
        ''' Scalar properties are set first and disciplines are appended afterwards. The order of
        ''' the Add and AddToDisciplinasAndArtistico calls matters because
        ''' SetOrdemOnDisciplinasByIndex runs only after the last of them.
        ''' </summary>
        Public Sub New()
            ' The numeric keys of the shown courses are all distinct: 674 here, 679 for Canto
            ' Gregoriano below, and 668, 670, 672, 707 and 708 in CursosEnsinoRecorrente.vb.
            ID = 674
            Nome = "Básico de Música 3º Ciclo"
            Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            AreaFormacao = "Artistica"
            ' Integrado goes with a list that mixes general subjects and artistic ones, whereas
            ' the Articulado theatre courses carry only artistic entries.
            TipoEnsino = InovarDal.TipoEnsinoArtistico.Integrado
            DecretoLei = "Portaria n.º 223-A/2018"

            ' Every array in this class has three values, while the second-cycle classes pass two.
            ' Entries 168 and 379 get 5 in every position.
            Disciplinas.Add(ConstroiDisciplina(168, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.EnsinoArtistico))
            Disciplinas.Add(ConstroiDisciplina(379, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.EnsinoArtistico))

            ' Only 13 is placed in Grupo.LE1, while 14, 15, 16 and 857 all share Grupo.LE2. All
            ' five language entries use {3, 3, 2}, so the third value differs from the first two.
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 2}, Grupo:=Grupo.LE1, Componente:=Componente.LinguasEstrangeiras))
            Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 2}, Grupo:=Grupo.LE2, Componente:=Componente.LinguasEstrangeiras))
            Disciplinas.Add(ConstroiDisciplina(15, New Double() {3, 3, 2}, Grupo:=Grupo.LE2, Componente:=Componente.LinguasEstrangeiras))
            Disciplinas.Add(ConstroiDisciplina(16, New Double() {3, 3, 2}, Grupo:=Grupo.LE2, Componente:=Componente.LinguasEstrangeiras))
            Disciplinas.Add(ConstroiDisciplina(857, New Double() {3, 3, 2}, Grupo:=Grupo.LE2, Componente:=Componente.LinguasEstrangeiras))
            ' Entries 29 and 30 each get {5, 5, 5} here, whereas the Canto Gregoriano course below
            ' gives them {3, 3, 3} and {2, 2, 2}. Entries 31 and 32 differ between the two courses
            ' in the same way.
            Disciplinas.Add(ConstroiDisciplina(29, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.CienciasSociaisHumanas))
            Disciplinas.Add(ConstroiDisciplina(30, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.CienciasSociaisHumanas))

            ' 1006 is the only entry tagged Componente.Geral in this file, with 1 in each
            ' position.
            Disciplinas.Add(ConstroiDisciplina(1006, New Double() {1, 1, 1}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Geral))

            Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Matematica))
            Disciplinas.Add(ConstroiDisciplina(31, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.CienciasFisicasNaturais))
            Disciplinas.Add(ConstroiDisciplina(32, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.CienciasFisicasNaturais))
            Disciplinas.Add(ConstroiDisciplina(33, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.ExpressoesTecnologias))
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.ExpressoesTecnologias))

            ' From here the entries go through AddToDisciplinasAndArtistico instead of
            ' Disciplinas.Add. Because they are added after the general curriculum, they hold
            ' later list positions when SetOrdemOnDisciplinasByIndex runs.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(47, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.FormacaoArtisticaEspecializada))
            ' The ensemble and instrument IDs are read from the .ID of
            ' InovarDal.ArtisticoDisciplinasHelper members when the constructor runs, not written
            ' as literals. Changing a helper member therefore changes the entry built here.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_Coro.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_MusicaCamara.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_Orquestra.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))
            ' Twenty-seven instrument entries follow, all tagged Componente.Instrumento with {2,
            ' 2, 2}. The same instruments appear in the same order in CursoBasicoDeMusica2Ciclo,
            ' but with two-value arrays.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Acordeao.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Alaude.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Bandolim.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Bateria.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Clarinete.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Clavicordio.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Contrabaixo.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Cravo.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Fagote.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_FlautaBisel.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Flauta.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_GuitarraClassica.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_GuitarraPortuguesa.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Harpa.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Oboe.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Orgao.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Percussao.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Piano.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Saxofone.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Trombone.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Trompa.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Trompete.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Tuba.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_ViolaDaGamba.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Violeta.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Violino.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Violoncelo.ID, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Instrumento))

            ' 12 is appended last with plain Disciplinas.Add, after the artistic block, so it
            ' becomes the 48th entry: 16 direct adds and 32 artistic ones come before it.
            Disciplinas.Add(ConstroiDisciplina(12, New Double() {1, 1, 1}, Grupo:=Grupo.SemGrupo, Componente:=Componente.AtividadesComplementaresCurriculares))

            ' Called after the final add, so it sees the complete 48-entry list. Moving an add
            ' line changes the position that entry holds when this runs.
            SetOrdemOnDisciplinasByIndex()

        End Sub

    End Class

    Public Class CursoBasicoDeCantoGregoriano3Ciclo : Inherits Curso

        ''' <summary>
        ''' As in the music course, this Instance triggers the constructor once, at shared-field
        ''' initialisation.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeCantoGregoriano3Ciclo

        ''' <summary>
        ''' This constructor uses the same skeleton as the music course. It differs in the values
        ''' given to 29 to 32, in using 3 instead of 2 for the ensemble entries, and in replacing
        ''' the instrument list with 48 and 51.
        ''' </summary>
        Public Sub New()
            ID = 679
            Nome = "Básico de Canto Gregoriano 3º Ciclo"
            Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = InovarDal.TipoEnsinoArtistico.Integrado
            DecretoLei = "Portaria n.º 223-A/2018"

            Disciplinas.Add(ConstroiDisciplina(168, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.EnsinoArtistico))
            Disciplinas.Add(ConstroiDisciplina(379, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.EnsinoArtistico))

            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 2}, Grupo:=Grupo.LE1, Componente:=Componente.LinguasEstrangeiras))
            Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 2}, Grupo:=Grupo.LE2, Componente:=Componente.LinguasEstrangeiras))
            Disciplinas.Add(ConstroiDisciplina(15, New Double() {3, 3, 2}, Grupo:=Grupo.LE2, Componente:=Componente.LinguasEstrangeiras))
            Disciplinas.Add(ConstroiDisciplina(16, New Double() {3, 3, 2}, Grupo:=Grupo.LE2, Componente:=Componente.LinguasEstrangeiras))
            Disciplinas.Add(ConstroiDisciplina(857, New Double() {3, 3, 2}, Grupo:=Grupo.LE2, Componente:=Componente.LinguasEstrangeiras))
            ' Here 29 gets {3, 3, 3} and 30 gets {2, 2, 2}, against {5, 5, 5} for each in the
            ' music course. Entries 31 and 32 below follow the same split.
            Disciplinas.Add(ConstroiDisciplina(29, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.CienciasSociaisHumanas))
            Disciplinas.Add(ConstroiDisciplina(30, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.CienciasSociaisHumanas))

            Disciplinas.Add(ConstroiDisciplina(1006, New Double() {1, 1, 1}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Geral))

            Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 5, 5}, Grupo:=Grupo.SemGrupo, Componente:=Componente.Matematica))
            Disciplinas.Add(ConstroiDisciplina(31, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.CienciasFisicasNaturais))
            Disciplinas.Add(ConstroiDisciplina(32, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.CienciasFisicasNaturais))
            Disciplinas.Add(ConstroiDisciplina(33, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.ExpressoesTecnologias))
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.ExpressoesTecnologias))

            AddToDisciplinasAndArtistico(ConstroiDisciplina(47, New Double() {2, 2, 2}, Grupo:=Grupo.SemGrupo, Componente:=Componente.FormacaoArtisticaEspecializada))
            ' The ensemble entries use 3 in each position here and add
            ' ClassesConjunto_CoroGregoriano, which the music course does not include.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto.ID, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_Coro.ID, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_MusicaCamara.ID, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_Orquestra.ID, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_CoroGregoriano.ID, New Double() {3, 3, 3}, Grupo:=Grupo.SemGrupo, Componente:=Componente.OutrasOfertas))

            ' Entries 48 and 51 take the place of the instrument list. The second-cycle Canto
            ' Gregoriano course pairs 48 with 50 instead.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(48, New Double() {1, 1, 1}, Grupo:=Grupo.SemGrupo, Componente:=Componente.FormacaoArtisticaEspecializada))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(51, New Double() {1, 1, 1}, Grupo:=Grupo.SemGrupo, Componente:=Componente.FormacaoArtisticaEspecializada))

            Disciplinas.Add(ConstroiDisciplina(12, New Double() {1, 1, 1}, Grupo:=Grupo.SemGrupo, Componente:=Componente.AtividadesComplementaresCurriculares))

            ' Runs on the finished list of 24 entries: 15 direct adds, 8 artistic ones, then 12.
            SetOrdemOnDisciplinasByIndex()

        End Sub

    End Class

End Namespace
