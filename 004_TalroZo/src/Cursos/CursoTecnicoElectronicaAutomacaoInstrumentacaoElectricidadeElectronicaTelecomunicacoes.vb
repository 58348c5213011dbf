' Sets up course 541 as a Curso subclass whose constructor assigns ID, name, level and training
' area. It then fills Disciplinas with sixteen entries built by ConstroiDisciplina. Each entry
' pairs a subject ID with a three-value Double array and a Componente. Its sociocultural and
' scientific entries are the same as in the other electrical courses. The technical block is its
' own. The shared Instance field holds one object built on first access to the class.
Namespace Cursos

    Public Class CursoTecnicoElectronicaAutomacaoInstrumentacaoElectricidadeElectronicaTelecomunicacoes
        Inherits Curso
        Public Shared Instance As New CursoTecnicoElectronicaAutomacaoInstrumentacaoElectricidadeElectronicaTelecomunicacoes

        Public Sub New()
            ' This is unique among the course IDs 536 to 545 used in this folder.
            ID = 541
            Nome = "Curso: Técnico de Electrónica, Automação e Instrumentação"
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

            ' Subject 803 gets {5, 4, 4}, the same array that 792 gets in courses 537, 538, 539
            ' and 542. The subject ID is different, though.
            Disciplinas.Add(ConstroiDisciplina(803, New Double() {5, 4, 4}, Componente.TecnicaTecnologicaPratica)) 'Electrónica e Automação
            Disciplinas.Add(ConstroiDisciplina(654, New Double() {0, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Sistemas Digitais
            Disciplinas.Add(ConstroiDisciplina(804, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica)) 'Instrumentação
            Disciplinas.Add(ConstroiDisciplina(805, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Instalações Eléctricas
            ' Technical drawing uses subject ID 456 here, while courses 537, 538, 539, 540 and 542
            ' use 795. They are therefore different subject IDs in Disciplinas.
            Disciplinas.Add(ConstroiDisciplina(456, New Double() {4, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Desenho Tecnico
            ' The technical positions sum to 12, 13 and 21. With the shared blocks, the course
            ' totals are 35, 35 and 32.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
