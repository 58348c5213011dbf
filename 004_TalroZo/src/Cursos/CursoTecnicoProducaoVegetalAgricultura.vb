Namespace Cursos
''' <summary>
''' Crop production course, ID 527, the lowest of these course IDs. Weekly hours per year:
''' Sociocultural 13, 13, 0; Cientifica 10, 10, 8; TecnicaTecnologicaPratica 15, 15, 42; total 38,
''' 38, 50.
''' </summary>
Public Class CursoTecnicoProducaoVegetalAgricultura
    Inherits Curso

    ''' <summary>
    ''' Single shared instance, built once when the class is first used. Its subject list is not
    ''' rebuilt on later reads.
    ''' </summary>
    Public Shared Instance As CursoTecnicoProducaoVegetalAgricultura = New CursoTecnicoProducaoVegetalAgricultura

    Public Sub New()
        ID = 527
        Nome = "Curso: Técnico de Produção Vegetal"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        ' AreaFormacao here is "Agricultura" alone, unlike courses 530 and 532, so an exact string
        ' match keeps this course apart from them.
        AreaFormacao = "Agricultura"

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        ' These four Cientifica entries and their hours are the same as in course 530, which is
        ' why both get 10, 10 and 8 per year.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {4, 4, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.GeoGrafiaAplicadaAgricultura, New Double() {3, 3, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiasInformacao, New Double() {0, 0, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.OrganizacaoGestaoEmpresas, New Double() {3, 3, 0}, Componente.Cientifica))

        ' Year 3 technical hours add up as Biologia 5, MecanizacaoAgricola 6, ProducaoVegetal 4,
        ' seven 3-hour subjects and 6 of workplace training: 5 + 6 + 4 + 21 + 6 = 42.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Biologia, New Double() {2, 2, 5}, Componente.TecnicaTecnologicaPratica))
        ' MecanizacaoAgricola, Biologia and ProducaoVegetal run all three years. Year 1 is 2 + 3 +
        ' 4 + MelhoramentoOgm 3 + JardimSPordutidade 3 = 15. Year 2 swaps MelhoramentoOgm for
        ' ConstrucoesRurais 3 and so stays at 15.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MecanizacaoAgricola, New Double() {3, 3, 6}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProducaoVegetal, New Double() {4, 4, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MelhoramentoOgm, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ConstrucoesRurais, New Double() {0, 3, 0}, Componente.TecnicaTecnologicaPratica))
        ' This entry and the five after it each give 3 hours in year 3 only. Together with
        ' JardimSPordutidade, they make up the seven 3-hour subjects in the year-3 sum.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.RedimentoRealtividadeHortafrutiCultura, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProjetoTecnologicoAgricola, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.RedimentoRealtividadeCerealFooder, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.RedimentoRealtividadeVitiVinicola, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.PequenoFrutoMedronCitrinose, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FruticulturaFrutosEstimulantes, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.JardimSPordutidade, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))

        ' Year 3 total is 0 Sociocultural + 8 Cientifica + 42 technical = 50, the highest yearly
        ' load of the courses in this document.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub

End Class
End Namespace
