' Represents course 538 as a Curso subclass whose constructor fills the inherited fields and adds
' sixteen subjects. Each subject is built by ConstroiDisciplina from an ID, a three-entry Double
' array and a Componente, and is added grouped by component. The shared Instance gives one ready
' object on first use of the class. Only the third and fourth technical entries set it apart from
' course 537.
Namespace Cursos

    Public Class CursoTecnicoElectronicaTelecomunicacoesElectricidadeElectronicaTelecomunicacoes
        Inherits Curso
        Public Shared Instance As New CursoTecnicoElectronicaTelecomunicacoesElectricidadeElectronicaTelecomunicacoes

        Public Sub New()
            ' This ID appears once among the courses in this folder, whose IDs span 536 to 545.
            ID = 538
            Nome = "Curso: Técnico de Electrónica e Telecomunicações"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
            AreaFormacao = "Electricidade, Electrónica e Telecomunicações"

            Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Português
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Inglês
            Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Francês
            Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural)) 'Tic Tecnologias de informação e comunicação
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural)) 'Ed. Fisica

            Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica)) 'Matemática
            Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica)) 'TIC
            Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica)) 'Fisica
            Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 2, 0}, Componente.Cientifica)) 'Desenho tecnico
            Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica)) 'Segurança Higiene no trabalho

            Disciplinas.Add(ConstroiDisciplina(792, New Double() {5, 4, 4}, Componente.TecnicaTecnologicaPratica)) 'Electrónica fundamental
            Disciplinas.Add(ConstroiDisciplina(452, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica)) 'Electricidade e electrónica
            ' Subject 253 has a value only in the third position. Together with 798 it replaces
            ' the 796 and 797 pair from course 537.
            Disciplinas.Add(ConstroiDisciplina(253, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Redes eléctricas e telecomunicacoes
            ' Its {3, 3, 4} array matches the one 797 has in course 537, so both courses keep the
            ' same technical sums.
            Disciplinas.Add(ConstroiDisciplina(798, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Telecomunicações
            Disciplinas.Add(ConstroiDisciplina(795, New Double() {4, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Desenho Tecnico
            ' Technical sums are 5+0+0+3+4+0 = 12, then 13 and 21. The whole course gives 35, 35
            ' and 32.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
