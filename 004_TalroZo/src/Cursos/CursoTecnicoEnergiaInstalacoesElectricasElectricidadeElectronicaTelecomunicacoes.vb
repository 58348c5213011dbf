' Builds course 540 as a Curso subclass, with its data fixed in the constructor. ID, Nome, Nivel
' and AreaFormacao are set first. Then sixteen subjects made by ConstroiDisciplina are appended to
' Disciplinas in sociocultural, scientific and technical order. The shared Instance field creates
' one object when the class is first touched. The first two blocks repeat those of the other
' electrical courses.
Namespace Cursos

    Public Class CursoTecnicoEnergiaInstalacoesElectricasElectricidadeElectronicaTelecomunicacoes
        Inherits Curso
        Public Shared Instance As New CursoTecnicoEnergiaInstalacoesElectricasElectricidadeElectronicaTelecomunicacoes

        Public Sub New()
            ' This is unique among the IDs 536 to 545 used by the course classes in this folder.
            ID = 540
            Nome = "Curso: Técnico de Energia e Instalações Eléctricas"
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

            ' Subject 427 carries a value only in the first position. It is the only technical
            ' entry here that is zero in both later positions.
            Disciplinas.Add(ConstroiDisciplina(427, New Double() {5, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Produção e distribuição de eletricidade
            Disciplinas.Add(ConstroiDisciplina(793, New Double() {0, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Electrotecnia Aplicada
            Disciplinas.Add(ConstroiDisciplina(801, New Double() {0, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Instalações Eléctricas Interiores
            Disciplinas.Add(ConstroiDisciplina(802, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica)) 'Máquinas Eléctricas
            ' Desenho técnico (795) is nonzero in all three positions here. This differs from the
            ' {4, 3, 0} it has in courses 537 and 538.
            Disciplinas.Add(ConstroiDisciplina(795, New Double() {4, 4, 4}, Componente.TecnicaTecnologicaPratica)) 'Desenho técnico
            ' The technical positions sum to 5+0+0+3+4+0 = 12, 0+3+3+3+4+0 = 13 and 0+4+4+3+4+6 =
            ' 21. The course totals are 35, 35 and 32.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
