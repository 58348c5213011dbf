' Describes course 537 in the same way as the other electrical courses, through a constructor on a
' Curso subclass. It sets the inherited identity fields, then adds fifteen subjects to Disciplinas
' through ConstroiDisciplina, grouped by Componente. The shared Instance field gives callers a
' ready-built object on first use of the class. The sociocultural and scientific blocks match
' course 542 entry for entry. Only the technical block differs.
Namespace Cursos

    Public Class CursoTecnicoElectronicaAudioElectricidadeElectronicaTelecomunicacoes
        Inherits Curso
        Public Shared Instance As New CursoTecnicoElectronicaAudioElectricidadeElectronicaTelecomunicacoes

        Public Sub New()
            ' This is distinct from the other course IDs in this folder, which run from 536 to
            ' 545.
            ID = 537
            Nome = "Curso: Técnico de Electrónica/Áudio, Video e TV"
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
            ' Here 796 and 797 take the place of 806 from course 542. Desenho Tecnico (795) also
            ' drops its third value from 4 to 0. The technical third-position total stays
            ' 4+3+4+4+0+6 = 21.
            Disciplinas.Add(ConstroiDisciplina(796, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Instalações eléctricas
            Disciplinas.Add(ConstroiDisciplina(797, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Circuitos Electrónicos
            Disciplinas.Add(ConstroiDisciplina(795, New Double() {4, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Desenho Tecnico
            ' The three positions total 35, 35 and 32 over all entries, the same as course 542.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
