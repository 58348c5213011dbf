Namespace Cursos

    ''' <summary>
    ''' Course 544, in the extractive-industries area.
    ''' </summary>
    Public Class CursoTecnicoGeologiaMinasIndustriasExtractivas
        Inherits Curso
        Public Shared Instance As New CursoTecnicoGeologiaMinasIndustriasExtractivas

        ''' <summary>
        ''' Sets the fixed data and subject list.
        ''' </summary>
        Public Sub New()
            ID = 544
            Nome = "Curso: Técnico de Geologia e Minas"
            Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
            AreaFormacao = "Indústrias Extractivas"

            ' Sociocultural hours are 13, 13 and 0.
            Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Português
            Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Inglês
            Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural)) 'Francês
            Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural)) 'Tic Tecnologias de informação e comunicação
            Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural)) 'Ed. Fisica

            ' Scientific totals are 5+3+3 = 11, 4+3+3 = 10 and 5+3+2 = 10.
            Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica)) 'Matemática
            Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica)) 'TIC
            ' Geology sits in the scientific block here but in the technical block in course 536.
            Disciplinas.Add(ConstroiDisciplina(188, New Double() {3, 3, 3}, Componente.Cientifica)) 'Geologia
            Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica)) 'Segurança Higiene no trabalho

            Disciplinas.Add(ConstroiDisciplina(750, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Sistemas de Eliminação de resíduos líquidos e sólidos
            Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Desenho Tecnico
            Disciplinas.Add(ConstroiDisciplina(816, New Double() {4, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Geologia aplicada
            ' ID 784 has only 2 hours, all in year one, while course 536 gives the same ID 4 hours
            ' in each year.
            Disciplinas.Add(ConstroiDisciplina(784, New Double() {2, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Topografia geral
            Disciplinas.Add(ConstroiDisciplina(817, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica)) 'Métodos de pesquisa geológica mineira
            Disciplinas.Add(ConstroiDisciplina(818, New Double() {0, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Mecanização e desmonte
            Disciplinas.Add(ConstroiDisciplina(819, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica)) 'Tratamento de minérios
            Disciplinas.Add(ConstroiDisciplina(814, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Sistemas de movimento de cargas
            Disciplinas.Add(ConstroiDisciplina(820, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Técnicas de escoramento e suporte de terras
            Disciplinas.Add(ConstroiDisciplina(815, New Double() {0, 0, 2}, Componente.TecnicaTecnologicaPratica)) 'Motores de combustão
            ' Technical totals are 11, 12 and 22, for overall weekly totals of 35, 35 and 32.
            Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Prática em contexto de trabalho
        End Sub
    End Class
End Namespace
