Namespace Cursos

    ''' <summary>
    ''' Course 543, in the extractive-industries area.
    ''' </summary>
    Public Class CursoTecnicoPerfuracaoProducaoPetroliferasIndustriasExtractivas
        Inherits Curso
        Public Shared Instance As New CursoTecnicoPerfuracaoProducaoPetroliferasIndustriasExtractivas

        ''' <summary>
        ''' Sets the fixed data and subject list.
        ''' </summary>
        Public Sub New()
            ID = 543
            Nome = "Curso: Técnico de Perfuração e Produção Petrolíferas"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
            AreaFormacao = "Indústrias Extractivas"

            ' Sociocultural hours are 13, 13 and 0.
            Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Português
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Inglês
            Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Francês
            Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural)) 'Tic Tecnologias de informação e comunicação
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural)) 'Ed. Fisica

            ' There are only four scientific entries: no physics and no drawing. Totals are 5+3+3
            ' = 11, then 4+3 = 7, then 5+2 = 7.
            Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica)) 'Matemática
            Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica)) 'TIC
            Disciplinas.Add(ConstroiDisciplina(807, New Double() {3, 0, 0}, Componente.Cientifica)) 'Quimica
            Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica)) 'Segurança Higiene no trabalho

            Disciplinas.Add(ConstroiDisciplina(750, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Sistemas de Eliminação de resíduos líquidos e sólidos
            Disciplinas.Add(ConstroiDisciplina(426, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Electrotecnia
            ' ID 686 is technical here but scientific in the electricity courses, because the
            ' component is chosen per course.
            Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Desenho Tecnico
            Disciplinas.Add(ConstroiDisciplina(808, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Super estrutura
            ' Year-one technical hours are 3+2+3+4 = 12. Year two adds 3+4+4+4 = 15.
            Disciplinas.Add(ConstroiDisciplina(809, New Double() {4, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Sistemas de produção
            Disciplinas.Add(ConstroiDisciplina(810, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica)) 'Fluídos de perfuração
            Disciplinas.Add(ConstroiDisciplina(811, New Double() {0, 4, 3}, Componente.TecnicaTecnologicaPratica)) 'Sistemas de circulação de fluídos
            Disciplinas.Add(ConstroiDisciplina(812, New Double() {0, 4, 4}, Componente.TecnicaTecnologicaPratica)) 'Operações de perfuração
            Disciplinas.Add(ConstroiDisciplina(813, New Double() {0, 4, 3}, Componente.TecnicaTecnologicaPratica)) 'Tecnologia de perfuração
            Disciplinas.Add(ConstroiDisciplina(814, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Sistemas de movimento de cargas
            Disciplinas.Add(ConstroiDisciplina(815, New Double() {0, 0, 2}, Componente.TecnicaTecnologicaPratica)) 'Motores de combustão
            ' Work practice gets 4 hours in year three here, not 6. The year-three technical total
            ' is 25.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
