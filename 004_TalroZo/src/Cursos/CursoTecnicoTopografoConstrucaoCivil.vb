' Describes course 536, in the Construção Civil area, as a Curso subclass whose constructor sets
' ID, name, level and area. It then adds seventeen subjects to Disciplinas via ConstroiDisciplina,
' in sociocultural, scientific and technical order. The shared Instance field creates one object
' on first use of the class. The first two blocks equal those of the electrical courses. The
' technical block has seven entries.
Namespace Cursos

    Public Class CursoTecnicoTopografoConstrucaoCivil
        Inherits Curso
        Public Shared Instance As New CursoTecnicoTopografoConstrucaoCivil

        Public Sub New()
            ' This is the lowest of the IDs 536 to 545 used by the courses in this folder.
            ID = 536
            Nome = "Curso: Técnico de Topógrafo"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
            AreaFormacao = "Construção Civil"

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

            Disciplinas.Add(ConstroiDisciplina(69, New Double() {4, 4, 0}, Componente.TecnicaTecnologicaPratica)) 'Topografia fundamental
            Disciplinas.Add(ConstroiDisciplina(225, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Geometria descritiva e perspectiva
            ' Subject 784 gets {4, 4, 4} here and {2, 0, 0} in course 544. The array is per
            ' course.
            Disciplinas.Add(ConstroiDisciplina(784, New Double() {4, 4, 4}, Componente.TecnicaTecnologicaPratica)) 'Topografia geral
            ' Geologia (188) is in the technical component here but in the scientific one in
            ' course 544. So the Componente argument, not the ID, decides the grouping.
            Disciplinas.Add(ConstroiDisciplina(188, New Double() {4, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Geologia
            Disciplinas.Add(ConstroiDisciplina(791, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Estrada
            Disciplinas.Add(ConstroiDisciplina(481, New Double() {0, 4, 4}, Componente.TecnicaTecnologicaPratica)) 'Desenho topográfico
            ' Technical sums are 12, 4+0+4+0+0+4+0 = 12 and 21. The course totals are 35, 34 and
            ' 32, so the second position is one lower than in the electrical courses.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
