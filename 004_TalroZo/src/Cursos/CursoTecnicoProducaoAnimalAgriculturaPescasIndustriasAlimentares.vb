Namespace Cursos
''' <summary>
''' Animal production course, ID 530. Weekly hours per year: Sociocultural 13, 13, 0; Cientifica 10,
''' 10, 8; TecnicaTecnologicaPratica 15, 15, 27; total 38, 38, 35.
''' </summary>
Public Class CursoTecnicoProducaoAnimalAgriculturaPescasIndustriasAlimentares
    Inherits Curso

    ''' <summary>
    ''' Shared course object built once by the type initializer. Further New calls would add a
    ''' second, independent set of entries.
    ''' </summary>
    Public Shared Instance As CursoTecnicoProducaoAnimalAgriculturaPescasIndustriasAlimentares = New CursoTecnicoProducaoAnimalAgriculturaPescasIndustriasAlimentares

    Public Sub New()
        ID = 530
        Nome = "Curso: Técnico de Produção Animal"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        ' Course 532 sets this same AreaFormacao string, so it identifies a group of courses, not
        ' a single one.
        AreaFormacao = "Agricultura, Pescas e Industrias Alimentares"

        ' The Sociocultural block (13, 13 and 0 hours) is the same in every course here.
        ' Portugues, both foreign languages, HistoriaCidadania and Filosofia all end after year 2.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        ' Cientifica is 4 + 3 + 3 = 10 in years 1 and 2. In year 3, GeoGrafiaAplicadaAgricultura
        ' and OrganizacaoGestaoEmpresas stop and TecnologiasInformacao starts, giving 4 + 4 = 8.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {4, 4, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.GeoGrafiaAplicadaAgricultura, New Double() {3, 3, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiasInformacao, New Double() {0, 0, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.OrganizacaoGestaoEmpresas, New Double() {3, 3, 0}, Componente.Cientifica))

        ' Biologia is 2, 2, 0 here against 2, 2, 5 in courses 527 and 532, so this course has no
        ' year-3 Biologia hours.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Biologia, New Double() {2, 2, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProducaoVegetal, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica))
        ' Year 1 technical hours are Biologia 2, NutricaoAlimentacaoAnimal 3, SegurancaHigiene 4,
        ' ConstrucoesRurais 3 and JardimSPordutidade 3, 15 in all. Year 2 stays at 15 as 2 +
        ' ProducaoVegetal 3 + 4 + SaudeHigieneInstalacoesAnimais 3 + 3, with the year-1-only
        ' entries replaced.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.NutricaoAlimentacaoAnimal, New Double() {3, 4, 3}, Componente.TecnicaTecnologicaPratica))
        ' SegurancaHigiene runs in year 1 only and SaudeHigieneInstalacoesAnimais in year 2 only.
        ' Each has its own entry with its own hours.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.SegurancaHigiene, New Double() {4, 0, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.SaudeHigieneInstalacoesAnimais, New Double() {0, 3, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ConstrucoesRurais, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
        ' This entry and the three after it each give 3 hours in year 3 only. With ProducaoVegetal
        ' 3, NutricaoAlimentacaoAnimal 3, JardimSPordutidade 3 and workplace training 6, year 3
        ' sums to 12 + 9 + 6 = 27.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.RedimentoRealtividadeHortafrutiCultura, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProducaoProdutosAnimais, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FruticulturaFrutosEstimulantes, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.OqualidadeProdutosAnimais, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.JardimSPordutidade, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))

        ' Year 3 carries the heaviest technical load, 27 hours, which includes these 6 hours of
        ' workplace training.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub


End Class
End Namespace
