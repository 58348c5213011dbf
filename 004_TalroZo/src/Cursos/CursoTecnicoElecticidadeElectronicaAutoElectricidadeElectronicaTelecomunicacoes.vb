' Builds one course as a subclass of Curso, with the whole description set up in the constructor.
' The constructor fills the inherited ID, Nome, Nivel and AreaFormacao, then appends subjects to
' Disciplinas. Each subject comes from ConstroiDisciplina, given a subject ID, a three-element
' Double array and a Componente value. The shared Instance field creates one object when the class
' is first used, so callers can read the course without building it. Any further New call repeats
' the same additions on its own new object.
Namespace Cursos

    Public Class CursoTecnicoElecticidadeElectronicaAutoElectricidadeElectronicaTelecomunicacoes
        Inherits Curso
        Public Shared Instance As New CursoTecnicoElecticidadeElectronicaAutoElectricidadeElectronicaTelecomunicacoes

        Public Sub New()
            ' The ten course classes in this folder use IDs 536 to 545, each one once, so 542
            ' identifies this course among them.
            ID = 542
            Nome = "Curso: Técnico de Electricidade e Electrónica Auto"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
            AreaFormacao = "Electricidade, Electrónica e Telecomunicações"

            ' Each subject array has three entries. The five sociocultural entries are zero in the
            ' third position.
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
            Disciplinas.Add(ConstroiDisciplina(806, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Electrónica aplicada
            ' The same subject ID 795 gets {4, 3, 0} in course 537 and {4, 4, 4} in course 540. So
            ' the array is set per course and does not follow from the subject ID.
            Disciplinas.Add(ConstroiDisciplina(795, New Double() {4, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Desenho tecnico
            ' Summed over the fifteen entries, the three positions give 35, 35 and 32. The first
            ' is 13 sociocultural plus 10 scientific plus 12 technical.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
