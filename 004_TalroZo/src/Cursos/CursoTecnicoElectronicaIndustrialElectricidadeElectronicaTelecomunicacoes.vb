Namespace Cursos
''' <summary>
''' Industrial electronics course, ID 535, the highest of these course IDs. Weekly hours per year:
''' Sociocultural 13, 13, 0; Cientifica 10, 9, 11; TecnicaTecnologicaPratica 12, 13, 21; total 35,
''' 35, 32.
''' </summary>
Public Class CursoTecnicoElectronicaIndustrialElectricidadeElectronicaTelecomunicacoes
    Inherits Curso

    ''' <summary>
    ''' Shared course object, created once by the type initializer on first use. Later reads return
    ''' that same object.
    ''' </summary>
    Public Shared Instance As CursoTecnicoElectronicaIndustrialElectricidadeElectronicaTelecomunicacoes = New CursoTecnicoElectronicaIndustrialElectricidadeElectronicaTelecomunicacoes

    Public Sub New()
        ID = 535
        Nome = "Curso: Técnico de Electrónica Industrial e Automação"
        ' Nivel has this same value in all eight courses here, so filtering on it alone does not
        ' separate them.
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Electricidade, Electrónica e Telecomunicações"

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        ' MatematicaBasica runs 5, 4, 5 here. Its 4 hours in year 2 are why Cientifica dips to 9
        ' that year.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {5, 4, 5}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Fisica, New Double() {3, 3, 0}, Componente.Cientifica))
        ' Eletronica and QuimicaAnaliticaInstrumental start in year 3 as Fisica and Biologia stop.
        ' That takes Cientifica from 9 to 5 + 4 + 2 = 11.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Eletronica, New Double() {0, 0, 4}, Componente.Cientifica))
        ' Biologia sits under Cientifica here but under TecnicaTecnologicaPratica in other
        ' courses. The component belongs to each entry, not to the subject.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Biologia, New Double() {2, 2, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.QuimicaAnaliticaInstrumental, New Double() {0, 0, 2}, Componente.Cientifica))

        ' Year 1 technical hours are CircuitosEletrônicos 5, ElectronicaIndustrial 3 and
        ' ConversaoEnergiaEficienciaReducaoPerdas 4, giving 12. DebuxoTecnico starts in year 2, so
        ' that year reaches 4 + 3 + 3 + 3 = 13.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.CircuitosEletrônicos, New Double() {5, 4, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.DebuxoTecnico, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Baterias, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ElectronicaIndustrial, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ConversaoEnergiaEficienciaReducaoPerdas, New Double() {4, 3, 0}, Componente.TecnicaTecnologicaPratica))
        ' Year 3 technical total is 4 + 3 + 4 + 4 + 6 = 21, with
        ' ConversaoEnergiaEficienciaReducaoPerdas ended. This entry is the largest single share
        ' that year.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub


End Class
End Namespace
