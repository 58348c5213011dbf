' Defines course 545 in the Informática area as a Curso subclass. Its constructor sets the
' identity fields and appends fifteen ConstroiDisciplina results to Disciplinas. The shared
' Instance field supplies one prebuilt object on first use of the class. The sociocultural block
' matches the other courses. In the scientific block, subject 808 sits where most courses put 686.
Namespace Cursos

    Public Class CursoTecnicoInformaticaInformatica
        Inherits Curso
        Public Shared Instance As New CursoTecnicoInformaticaInformatica

        Public Sub New()
            ' The highest of the IDs 536 to 545 used by the courses in this folder.
            ID = 545
            Nome = "Curso: Técnico de Informática"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
            AreaFormacao = "Informática"

            Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Português
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Inglês
            Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Francês
            Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural)) 'Tic Tecnologias de informação e comunicação
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural)) 'Ed. Fisica

            Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica)) 'Matemática
            Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica)) 'TIC
            Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica)) 'Fisica
            ' The {2, 2, 0} array is the one 686 receives in the other scientific blocks. The
            ' scientific sums therefore stay 10, 9 and 11.
            Disciplinas.Add(ConstroiDisciplina(808, New Double() {2, 2, 0}, Componente.Cientifica)) 'SIstemas de informação
            Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica)) 'Segurança Higiene no trabalho

            ' Subject 454 has the largest array here, with 6 in each position.
            Disciplinas.Add(ConstroiDisciplina(454, New Double() {6, 6, 6}, Componente.TecnicaTecnologicaPratica)) 'Introdução à Informática / Equipamentos informáticos
            Disciplinas.Add(ConstroiDisciplina(821, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Sistemas operativos
            Disciplinas.Add(ConstroiDisciplina(822, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica)) 'Redes de computadores
            Disciplinas.Add(ConstroiDisciplina(823, New Double() {3, 4, 0}, Componente.TecnicaTecnologicaPratica)) 'Programação e bases de dados
            ' There are five technical entries instead of six. They still sum to 6+0+3+3+0 = 12,
            ' then 13 and 21, for course totals of 35, 35 and 32.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho

        End Sub
    End Class
End Namespace
