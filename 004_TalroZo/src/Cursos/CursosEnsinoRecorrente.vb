' Five artistic courses are declared here, four for the second cycle and one for the third. Each
' is a Curso subclass with a Shared Instance and a constructor that sets identifying properties
' and then builds its discipline list from ConstroiDisciplina calls. The two theatre courses are
' Articulado and hold only artistic entries added through AddToDisciplinasAndArtistico. The music,
' dance and Canto Gregoriano courses are Integrado and mix Disciplinas.Add for general subjects
' with that artistic routine. Only the integrated courses end with SetOrdemOnDisciplinasByIndex.
' No constructor here passes Grupo, so its default from ConstroiDisciplina applies throughout.
Namespace Cursos

    ''' <summary>
    ''' This third-cycle theatre course has no general-curriculum entries: every discipline goes
    ''' through AddToDisciplinasAndArtistico.
    ''' </summary>
    Public Class CursoBasicoDeTeatro3CicloArticuladoSupletivo
        Inherits Curso

        ''' <summary>
        ''' Created at shared-field initialisation, which runs the constructor below once for this
        ''' Instance.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeTeatro3CicloArticuladoSupletivo

        Public Sub New()

            ' 708 sits next to the second-cycle theatre course's 707.
            ID = 708

            Nome = "Básico de Teatro 3º Ciclo, Regime: Articulado / Supletivo"
            Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            AreaFormacao = "Artistica"
            ' Articulado, unlike the Integrado courses, which also carry general subjects such as
            ' 5 and 13.
            TipoEnsino = InovarDal.TipoEnsinoArtistico.Articulado
            DecretoLei = "Portaria n.º 223-A/2018"

            ' Entries 1328 to 1331 each get {2, 2, 2}: the first two are TecnicaTecnologicaPratica
            ' and the last two FormacaoArtisticaEspecializada. The second-cycle class reuses 1328
            ' to 1330 with two values and has no 1331.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(1328, New Double() {2, 2, 2}, Componente:=Componente.TecnicaTecnologicaPratica))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(1329, New Double() {2, 2, 2}, Componente:=Componente.TecnicaTecnologicaPratica))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(1330, New Double() {2, 2, 2}, Componente:=Componente.FormacaoArtisticaEspecializada))
            ' The constructor ends after this add and makes no call to
            ' SetOrdemOnDisciplinasByIndex, unlike the integrated courses.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(1331, New Double() {2, 2, 2}, Componente:=Componente.FormacaoArtisticaEspecializada))

        End Sub

    End Class

    ''' <summary>
    ''' This second-cycle theatre course has the same shape as the 708 course, with one entry fewer.
    ''' </summary>
    Public Class CursoBasicoDeTeatro2CicloArticuladoSupletivo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeTeatro2CicloArticuladoSupletivo

        Public Sub New()

            ' 707 is one below the third-cycle theatre course's 708.
            ID = 707

            Nome = "Básico de Teatro 2º Ciclo, Regime: Articulado / Supletivo"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = InovarDal.TipoEnsinoArtistico.Articulado
            DecretoLei = "Portaria n.º 223-A/2018"

            ' Each array has two values, like the other second-cycle courses, against three in the
            ' 708 course.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(1328, New Double() {2, 2}, Componente:=Componente.TecnicaTecnologicaPratica))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(1329, New Double() {2, 2}, Componente:=Componente.TecnicaTecnologicaPratica))
            ' This is the last add, and as in the 708 course no ordering call follows it.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(1330, New Double() {2, 2}, Componente:=Componente.FormacaoArtisticaEspecializada))

        End Sub

    End Class

    ''' <summary>
    ''' This integrated second-cycle music course parallels CursoBasicoDeMusica3Ciclo but with
    ''' several differences: it uses two-value arrays, has 36 where that course has the language and
    ''' 29/30 entries, passes no Grupo argument, and tags its general subjects with different
    ''' Componente values.
    ''' </summary>
    Public Class CursoBasicoDeMusica2Ciclo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeMusica2Ciclo

        Public Sub New()

            ' 668 is the lowest ID among the shown courses.
            ID = 668

            Nome = "Básico de Música 2º Ciclo"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = InovarDal.TipoEnsinoArtistico.Integrado
            DecretoLei = "Portaria n.º 223-A/2018"

            ' Entries 168, 379, 13, 36 and 1006 are added without a Componente argument, so the
            ' default declared by ConstroiDisciplina applies. The dance and Canto Gregoriano
            ' courses pass Componente.EnsinoArtistico for 168 and 379 instead.
            Disciplinas.Add(ConstroiDisciplina(168, New Double() {6, 6}))
            Disciplinas.Add(ConstroiDisciplina(379, New Double() {6, 6}))
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3}))
            Disciplinas.Add(ConstroiDisciplina(36, New Double() {3, 3}))
            Disciplinas.Add(ConstroiDisciplina(1006, New Double() {1, 1}))

            ' Entries 5 and 31 are tagged Especifica, 33 is tagged Opcoes and 20 is tagged
            ' Cientifica. The third-cycle music course tags these same IDs Matematica,
            ' CienciasFisicasNaturais and ExpressoesTecnologias.
            Disciplinas.Add(ConstroiDisciplina(5, New Double() {6, 6}, Componente:=Componente.Especifica))
            Disciplinas.Add(ConstroiDisciplina(31, New Double() {3, 3}, Componente:=Componente.Especifica))
            Disciplinas.Add(ConstroiDisciplina(33, New Double() {2, 2}, Componente:=Componente.Opcoes))
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {3, 3}, Componente:=Componente.Cientifica))

            ' The artistic block starts with 47 at {3, 3}, followed by four ensemble entries at
            ' {2, 2} and then 27 instrument entries at {2, 2}. All of them are routed through
            ' AddToDisciplinasAndArtistico.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(47, New Double() {3, 3}, Componente:=Componente.FormacaoArtisticaEspecializada))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto.ID, New Double() {2, 2}, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_Coro.ID, New Double() {2, 2}, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_MusicaCamara.ID, New Double() {2, 2}, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_Orquestra.ID, New Double() {2, 2}, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Acordeao.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Alaude.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Bandolim.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Bateria.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Clarinete.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Clavicordio.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Contrabaixo.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Cravo.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Fagote.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_FlautaBisel.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Flauta.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_GuitarraClassica.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_GuitarraPortuguesa.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Harpa.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Oboe.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Orgao.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Percussao.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Piano.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Saxofone.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Trombone.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Trompa.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Trompete.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Tuba.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_ViolaDaGamba.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Violeta.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Violino.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.Inst_Violoncelo.ID, New Double() {2, 2}, Componente:=Componente.Instrumento))

            ' This is the 42nd and last entry: nine direct adds and 32 artistic ones come before
            ' it.
            Disciplinas.Add(ConstroiDisciplina(12, New Double() {1, 1}, Componente:=Componente.AtividadesComplementaresCurriculares))

            ' Called last, so the positions it works from follow the add order above, with 168
            ' first and 12 last.
            SetOrdemOnDisciplinasByIndex()

        End Sub

    End Class

    ''' <summary>
    ''' This dance course has no 20 and no ensemble or instrument entries. Its artistic part is 302
    ''' and 503 followed by the repertoire entries 53 and 54.
    ''' </summary>
    Public Class CursoBasicoDeDanca2Ciclo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeDanca2Ciclo

        Public Sub New()

            ' 670 lies between the second-cycle music course's 668 and Canto Gregoriano's 672.
            ID = 670

            Nome = "Básico de Dança 2º Ciclo"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = InovarDal.TipoEnsinoArtistico.Integrado
            DecretoLei = "Portaria n.º 223-A/2018"

            ' Unlike the music course, 168 and 379 are tagged Componente.EnsinoArtistico
            ' explicitly, while 13, 36 and 1006 still take the default.
            Disciplinas.Add(ConstroiDisciplina(168, New Double() {6, 6}, Componente:=Componente.EnsinoArtistico))
            Disciplinas.Add(ConstroiDisciplina(379, New Double() {6, 6}, Componente:=Componente.EnsinoArtistico))

            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3}))
            Disciplinas.Add(ConstroiDisciplina(36, New Double() {3, 3}))
            Disciplinas.Add(ConstroiDisciplina(1006, New Double() {1, 1}))

            Disciplinas.Add(ConstroiDisciplina(5, New Double() {6, 6}, Componente:=Componente.Especifica))
            Disciplinas.Add(ConstroiDisciplina(31, New Double() {3, 3}, Componente:=Componente.Especifica))
            Disciplinas.Add(ConstroiDisciplina(33, New Double() {2, 2}, Componente:=Componente.Opcoes))

            ' Entries 302 and 503 carry the largest values in either file, 10 in each position,
            ' and both are tagged TecnicaTecnologicaPratica.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(302, New Double() {10, 10}, Componente:=Componente.TecnicaTecnologicaPratica)) 'Dança (Classica)
            AddToDisciplinasAndArtistico(ConstroiDisciplina(503, New Double() {10, 10}, Componente:=Componente.TecnicaTecnologicaPratica)) 'Danças Tradicionais Portuguesas

            AddToDisciplinasAndArtistico(ConstroiDisciplina(53, New Double() {2, 2}, Componente:=Componente.FormacaoArtisticaEspecializada)) 'Repertório e Interpretação I (Classica)
            AddToDisciplinasAndArtistico(ConstroiDisciplina(54, New Double() {2, 2}, Componente:=Componente.FormacaoArtisticaEspecializada)) 'Repertório e Interpretação II(Classica)

            ' This is the 13th and final entry: 8 direct adds and 4 artistic ones come before it.
            Disciplinas.Add(ConstroiDisciplina(12, New Double() {1, 1}, Componente:=Componente.AtividadesComplementaresCurriculares))

            ' Runs on the complete 13-entry list, so reordering the add lines above changes the
            ' order it records.
            SetOrdemOnDisciplinasByIndex()

        End Sub

    End Class

    ''' <summary>
    ''' This is the second-cycle counterpart of CursoBasicoDeCantoGregoriano3Ciclo. It has the same
    ''' five ensemble entries at {3, 3}, then 48 and 50, where the third-cycle class uses 48 and 51.
    ''' </summary>
    Public Class CursoBasicoDeCantoGregoriano2Ciclo
        Inherits Curso

        Public Shared Instance As New CursoBasicoDeCantoGregoriano2Ciclo

        Public Sub New()

            ' 672 pairs with the third-cycle Canto Gregoriano ID 679.
            ID = 672

            Nome = "Básico de Canto Gregoriano 2º Ciclo"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            AreaFormacao = "Artistica"
            TipoEnsino = InovarDal.TipoEnsinoArtistico.Integrado
            DecretoLei = "Portaria n.º 223-A/2018"

            Disciplinas.Add(ConstroiDisciplina(168, New Double() {6, 6}, Componente:=Componente.EnsinoArtistico))
            Disciplinas.Add(ConstroiDisciplina(379, New Double() {6, 6}, Componente:=Componente.EnsinoArtistico))

            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3}))
            Disciplinas.Add(ConstroiDisciplina(36, New Double() {3, 3}))
            Disciplinas.Add(ConstroiDisciplina(1006, New Double() {1, 1}))

            Disciplinas.Add(ConstroiDisciplina(5, New Double() {6, 6}, Componente:=Componente.Especifica))
            Disciplinas.Add(ConstroiDisciplina(31, New Double() {3, 3}, Componente:=Componente.Especifica))
            Disciplinas.Add(ConstroiDisciplina(33, New Double() {2, 2}, Componente:=Componente.Opcoes))
            ' Unlike the dance course, this one keeps 20, tagged Componente.Cientifica as in the
            ' second-cycle music course.
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {3, 3}, Componente:=Componente.Cientifica))

            ' 47 gets {2, 2} here but {3, 3} in the second-cycle music course.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(47, New Double() {2, 2}, Componente:=Componente.FormacaoArtisticaEspecializada))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto.ID, New Double() {3, 3}, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_Coro.ID, New Double() {3, 3}, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_MusicaCamara.ID, New Double() {3, 3}, Componente:=Componente.OutrasOfertas))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_Orquestra.ID, New Double() {3, 3}, Componente:=Componente.OutrasOfertas))
            ' ClassesConjunto_CoroGregoriano is the ensemble entry found only in the two Canto
            ' Gregoriano courses.
            AddToDisciplinasAndArtistico(ConstroiDisciplina(InovarDal.ArtisticoDisciplinasHelper.ClassesConjunto_CoroGregoriano.ID, New Double() {3, 3}, Componente:=Componente.OutrasOfertas))

            AddToDisciplinasAndArtistico(ConstroiDisciplina(48, New Double() {1, 1}, Componente:=Componente.FormacaoArtisticaEspecializada))
            AddToDisciplinasAndArtistico(ConstroiDisciplina(50, New Double() {1, 1}, Componente:=Componente.FormacaoArtisticaEspecializada))

            Disciplinas.Add(ConstroiDisciplina(12, New Double() {1, 1}, Componente:=Componente.AtividadesComplementaresCurriculares))

            ' Runs on the finished 18-entry list: 9 direct adds, 8 artistic ones, then 12.
            SetOrdemOnDisciplinasByIndex()

        End Sub

    End Class

End Namespace
