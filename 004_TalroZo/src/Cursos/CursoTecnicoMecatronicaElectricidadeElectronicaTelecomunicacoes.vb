' Creates course 539 as a Curso subclass whose constructor assigns the identity fields and fills
' Disciplinas. The subjects are built by ConstroiDisciplina from an ID, three Double values and a
' Componente. The sociocultural and scientific entries match the other electrical courses. The
' technical block lists six subjects, starting with 426. The shared Instance field builds one
' object on first use of the class.
Namespace Cursos

    Public Class CursoTecnicoMecatronicaElectricidadeElectronicaTelecomunicacoes
        Inherits Curso
        Public Shared Instance As New CursoTecnicoMecatronicaElectricidadeElectronicaTelecomunicacoes

        Public Sub New()
            ' This occurs once among the course IDs 536 to 545 in this folder.
            ID = 539
            Nome = "Curso: Técnico de Mecatrónica"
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

            ' Subject 426 gets {0, 2, 3} here but {3, 0, 0} in course 543. Its values therefore
            ' depend on the course that adds it.
            Disciplinas.Add(ConstroiDisciplina(426, New Double() {0, 2, 3}, Componente.TecnicaTecnologicaPratica)) 'Electricidade e Electrónica
            Disciplinas.Add(ConstroiDisciplina(792, New Double() {5, 4, 4}, Componente.TecnicaTecnologicaPratica)) 'Electrónica fundamental
            Disciplinas.Add(ConstroiDisciplina(799, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Maquinas eléctricas
            Disciplinas.Add(ConstroiDisciplina(800, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Electrotecnia
            ' Desenho Tecnico is {4, 4, 0} here, compared with {4, 3, 0} in courses 537 and 538.
            ' The first entry's 2 in the second position keeps the technical second-position sum
            ' at 13.
            Disciplinas.Add(ConstroiDisciplina(795, New Double() {4, 4, 0}, Componente.TecnicaTecnologicaPratica)) 'Desenho Tecnico
            ' Technical sums are 0+5+0+3+4+0 = 12, then 13 and 21. The course totals are 35, 35
            ' and 32.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
