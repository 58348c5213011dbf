Imports TalroZo.Cursos

Public Class CursoTests

    <Fact>
    Public Sub ATechnicalCourseHoldsItsSubjectsWithOneLoadPerYear()
        ' Instance is a shared object; the catalogue test below expects CursoByID(545) to return
        ' this same reference.
        Dim curso = CursoTecnicoInformaticaInformatica.Instance

        Assert.Equal(15, curso.Disciplinas.Count)
        ' The test relies on subject 168 coming first in the course's list, so reordering that
        ' list breaks these checks.
        Dim portugues = curso.Disciplinas.First()
        Assert.Equal(168, portugues.IDDisciplina)
        Assert.Equal(Curso.Grupo.SemGrupo, portugues.IDGrupo)
        Assert.Equal({AnoEscolar.Y10.ID, AnoEscolar.Y11.ID, AnoEscolar.Y12.ID}, portugues.Distribuicao.Select(Function(r) r.Ano.ID).ToArray())
        ' There is one load per year, in the order of Distribuicao. The final year's load of 0
        ' still keeps its own row.
        Assert.Equal({3.0, 3.0, 0.0}, portugues.Distribuicao.Select(Function(r) r.Carga).ToArray())
        Assert.All(portugues.Distribuicao, Sub(r) Assert.Equal({Curso.Componente.Sociocultural}, r.Componentes))
        ' The weekly totals of the first year: 13 sociocultural, 10 scientific, 12 technical.
        Assert.Equal(35.0, curso.Disciplinas.Sum(Function(d) d.Distribuicao(0).Carga))
    End Sub

    <Fact>
    Public Sub ConstroiDisciplinaTakesOneLoadPerYearOfTheLevelAndDefaultsToNoGroupAndGeral()
        ' CursoDeTeste only sets the level. The second basic cycle covers the 5th and 6th years,
        ' so ConstroiDisciplina expects exactly two loads.
        Dim curso As New CursoDeTeste(NivelEnsinoAN.SegundoCicloEnsinoBasico)

        ' Two arguments pick the overload that passes no group or component, so the SemGrupo and
        ' Geral checked here are ConstroiDisciplina's own defaults.
        Dim d = curso.Constroi(5, {6, 6})
        Assert.Equal(Curso.Grupo.SemGrupo, d.IDGrupo)
        Assert.Equal({Curso.Componente.Geral}, d.Distribuicao(0).Componentes)
        Assert.Equal({AnoEscolar.PT5.ID, AnoEscolar.PT6.ID}, d.Distribuicao.Select(Function(r) r.Ano.ID).ToArray())

        ' Group and component pass through to the subject and to every year row; the second row
        ' carries Especifica as well.
        Dim comGrupo = curso.Constroi(14, {3, 3}, Curso.Grupo.LE2, Curso.Componente.Especifica)
        Assert.Equal(Curso.Grupo.LE2, comGrupo.IDGrupo)
        Assert.Equal({Curso.Componente.Especifica}, comGrupo.Distribuicao(1).Componentes)

        ' Three loads for a two-year level raise a plain Exception whose message names the
        ' expected count.
        Dim ex = Assert.Throws(Of Exception)(Function() curso.Constroi(7, {2, 2, 2}))
        Assert.Contains("2 cargas esperadas", ex.Message)
    End Sub

    <Fact>
    Public Sub TheArticulatedCourseCopiesTheArtisticSubjectsOfTheIntegratedOne()
        Dim integrado = CursoBasicoDeMusica1Ciclo.Instance
        Dim articulado = CursoBasicoDeMusica1CicloArticuladoSupletivo.Instance

        ' The integrated course holds its artistic subjects plus others. The articulated course
        ' holds exactly the artistic ones, in the same order, and none with ID 168.
        Assert.True(integrado.DisciplinasArtistico.Count > 0)
        Assert.True(integrado.Disciplinas.Count > integrado.DisciplinasArtistico.Count)
        Assert.Equal(integrado.DisciplinasArtistico.Select(Function(d) d.IDDisciplina), articulado.Disciplinas.Select(Function(d) d.IDDisciplina))
        Assert.Equal(integrado.DisciplinasArtistico.Select(Function(d) d.IDDisciplina), articulado.DisciplinasArtistico.Select(Function(d) d.IDDisciplina))
        Assert.DoesNotContain(articulado.Disciplinas, Function(d) d.IDDisciplina = 168)
    End Sub

    <Fact>
    Public Sub TheCatalogueFindsCoursesByIdAndTheOldArtisticCoursesStayApart()
        Dim catalogo As New Curso()

        ' CursoByID returns the shared instances themselves. It returns Nothing for 608, which
        ' only the old artistic catalogue below resolves.
        Assert.Same(CursoTecnicoInformaticaInformatica.Instance, catalogo.CursoByID(545))
        Assert.Same(CursoBasicoDeDanca3Ciclo.Instance, catalogo.CursoByID(676))
        Assert.Null(catalogo.CursoByID(608))
        ' CursosByListOfIDs skips the unknown ID 1 and is not relied on for order, hence the sort
        ' before comparing.
        Assert.Equal({664, 665}, catalogo.CursosByListOfIDs(New List(Of Integer) From {665, 664, 1}).Select(Function(c) c.ID).OrderBy(Function(i) i).ToArray())
        Assert.All(catalogo.ListaCursosArtisticosArticuladosSupletivos(), Sub(c) Assert.Equal(TipoEnsinoArtistico.Articulado, c.TipoEnsino))

        Dim antigos As New CursoArtisticoAntigoBase()
        Assert.Same(CursoBasicoDeMusica3Ciclo_225_2012.Instance, antigos.CursoByID(608))
        ' A technical course's code yields an empty sequence from the old catalogue, not Nothing,
        ' since Assert.Empty needs a collection.
        Assert.Empty(antigos.GetDisciplinasArtisticoByCodigoInterno(545))
    End Sub

    ''' <summary>
    ''' A subclass that sets Nivel in its constructor and forwards to ConstroiDisciplina, so the
    ''' test can build subjects for any level.
    ''' </summary>
    Private Class CursoDeTeste
        Inherits Curso

        Public Sub New(nivel As NivelEnsinoAN)
            Me.Nivel = nivel
        End Sub

        Public Function Constroi(id As Integer, cargas As Double(), Optional grupo As Grupo = Grupo.SemGrupo, Optional componente As Componente = Componente.Geral) As Disciplina
            Return ConstroiDisciplina(id, cargas, grupo, componente)
        End Function

        ''' <summary>
        ''' Needed beside the overload above so that a call with only an ID and loads reaches
        ''' ConstroiDisciplina without explicit group or component.
        ''' </summary>
        Public Function Constroi(id As Integer, cargas As Double()) As Disciplina
            Return ConstroiDisciplina(id, cargas)
        End Function
    End Class

    <Fact>
    Public Sub TheTenTechnicalCoursesNamedBySubjectJoinTheTechnicalListWithTheirFixedSubjects()
        ' ListaCursosTecnicos must include the subject-named courses and hold no course ID twice.
        Dim tecnicos = (New Curso()).ListaCursosTecnicos()
        Assert.Contains(CursoTecnicoGestaoEmpresarialAdministracaoServicos.Instance, tecnicos)
        Assert.Contains(CursoTecnicoProducaoVegetalAgricultura.Instance, tecnicos)
        Assert.Equal(tecnicos.Count, tecnicos.Select(Function(c) c.ID).Distinct().Count())
        Dim gestao = CursoTecnicoGestaoEmpresarialAdministracaoServicos.Instance
        ' For the gestao course, the first three subjects are Portugues and the two foreign
        ' languages, and the last is the workplace-training subject.
        Assert.Equal({Curso.Disciplina.Portugues, Curso.Disciplina.LnguaEstrangeiraI, Curso.Disciplina.LnguaEstrangeiraII},
                     gestao.Disciplinas.Take(3).Select(Function(d) d.IDDisciplina).ToArray())
        Assert.Equal(Curso.Disciplina.FormacaoEmContexoTrabalho, gestao.Disciplinas.Last().IDDisciplina)
    End Sub


End Class
