Namespace Cursos
''' <summary>
''' Forestry course, ID 532. Weekly hours per year: Sociocultural 13, 13, 0; Cientifica 10, 10, 8;
''' TecnicaTecnologicaPratica 12, 12, 36; total 35, 35, 44.
''' </summary>
Public Class CursoTecnicoRecursosFlorestaisAgriculturaPescasIndustriasAlimentares
    Inherits Curso

    ''' <summary>
    ''' Shared course object built by the type initializer on first use and returned on every later
    ''' read.
    ''' </summary>
    Public Shared Instance As CursoTecnicoRecursosFlorestaisAgriculturaPescasIndustriasAlimentares = New CursoTecnicoRecursosFlorestaisAgriculturaPescasIndustriasAlimentares

    Public Sub New()
        ID = 532
        Nome = "Curso: Técnico de Recursos Florestais"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        ' Same AreaFormacao string as course 530, so code grouping by area returns both courses
        ' together.
        AreaFormacao = "Agricultura, Pescas e Industrias Alimentares"

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {4, 4, 4}, Componente.Cientifica))
        ' Fisica takes the place that GeoGrafiaAplicadaAgricultura holds in courses 527 and 530,
        ' with the same 3, 3, 0 hours, so Cientifica still totals 10, 10 and 8.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Fisica, New Double() {3, 3, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiasInformacao, New Double() {0, 0, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.OrganizacaoGestaoEmpresas, New Double() {3, 3, 0}, Componente.Cientifica))

        ' Year 1 technical hours are Biologia 2, ProducaoVegetal 4,
        ' SandnichoEscuteiroBoiscuteirista 3 and TopografiaFlorestal 3, giving 12. Year 2 is 2 + 3
        ' + Maquinas 4 + RedimentoRealtividadeHortafrutiCultura 3 = 12.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Biologia, New Double() {2, 2, 5}, Componente.TecnicaTecnologicaPratica))
        ' ProducaoVegetal skips year 2. Maquinas takes its 4 hours there, and
        ' RedimentoRealtividadeHortafrutiCultura takes the 3 hours of TopografiaFlorestal, which
        ' is taught in year 1 only. This keeps technical hours at 12 in both of the first two
        ' years.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProducaoVegetal, New Double() {4, 0, 6}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.SandnichoEscuteiroBoiscuteirista, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TopografiaFlorestal, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Maquinas, New Double() {0, 4, 0}, Componente.TecnicaTecnologicaPratica))
        ' Here this entry runs 0, 3, 3, while courses 527 and 530 give it 0, 0, 3.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.RedimentoRealtividadeHortafrutiCultura, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica))
        ' Year 3 adds up as Biologia 5, ProducaoVegetal 6, SandnichoEscuteiroBoiscuteirista 4,
        ' RedimentoRealtividadeHortafrutiCultura 3, four 3-hour year-3-only entries and workplace
        ' training 6: 5 + 6 + 4 + 3 + 12 + 6 = 36.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.RedesCabinasPrimeirosSocorros, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.PequenoFrutoMedronCitrinose, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Tecnicas, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProjetoTecnologicoFlorestal, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        ' Workplace training accounts for 6 of the 36 technical hours in year 3.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub


End Class
End Namespace
