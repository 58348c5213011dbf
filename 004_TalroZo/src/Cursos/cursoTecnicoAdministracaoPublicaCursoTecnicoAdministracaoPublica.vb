' Defines five Curso subclasses at the SegundoCicloEnsinoSecundario level in the Administração e
' Serviços area, each exposing a shared Instance built by its constructor. Every constructor sets
' ID, Nome, Nivel and AreaFormacao, then adds its disciplines through the inherited
' ConstroiDisciplina, passing a discipline id, a three-value array and a Componente. Entries are
' grouped as Sociocultural, Cientifica and then TecnicaTecnologicaPratica. Every course opens with
' the same five Sociocultural entries and ends with discipline 227 at {0, 0, 6}.
Namespace Cursos
Public Class CursoTecnicoContabilidadeAdministracaoServicos
    Inherits Curso
    ''' <summary>
    ''' Because this is a shared field, the constructor runs once when the type initialises, and
    ''' Instance holds that object. New stays public, so more instances can still be made.
    ''' </summary>
    Public Shared Instance As New CursoTecnicoContabilidadeAdministracaoServicos
    Public Sub New()
        ' Each class in this file has its own ID, from 521 to 525, alongside a Nome, the same
        ' Nivel and the same AreaFormacao.
        ID = 521
        Nome = "Curso: Técnico de Contabilidade"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Administração e Serviços"
        ' The five Sociocultural entries and their arrays are identical in all five courses, with
        ' 0 as the third value in each.
        Disciplinas.Add(ConstroiDisciplina(168, {3, 3, 0}, Componente.Sociocultural)) 'L1 - Português
        Disciplinas.Add(ConstroiDisciplina(13, {3, 3, 0}, Componente.Sociocultural)) 'L?
        Disciplinas.Add(ConstroiDisciplina(14, {3, 3, 0}, Componente.Sociocultural)) 'L2 - Inglês
        Disciplinas.Add(ConstroiDisciplina(729, {2, 2, 0}, Componente.Sociocultural)) 'Filisophy 
        Disciplinas.Add(ConstroiDisciplina(20, {2, 2, 0}, Componente.Sociocultural)) 'Ed.Fisica             

        ' Discipline 5 gets {5, 4, 5} here and in courses 523 and 524, {4, 4, 4} in 522 and {4, 3,
        ' 4} in 525.
        Disciplinas.Add(ConstroiDisciplina(5, {5, 4, 5}, Componente.Cientifica)) 'English
        ' 196 is {0, 0, 3} here and in 524, but {2, 3, 0} in 522 and 523.
        Disciplinas.Add(ConstroiDisciplina(196, {0, 0, 3}, Componente.Cientifica)) 'Ecologia 
        ' 359 is {0, 0, 3} only here; the other four courses put its value first, as 3 or, in 523,
        ' as 4.
        Disciplinas.Add(ConstroiDisciplina(359, {0, 0, 3}, Componente.Cientifica)) 'TIC
        ' 207 has its value first here, whereas courses 522 to 524 give it {0, 0, 3} and 525 has
        ' no 207 entry.
        Disciplinas.Add(ConstroiDisciplina(207, {3, 0, 0}, Componente.Cientifica)) 'Matematica

        ' 730 sits under Cientifica, as in course 524, with the same {4, 4, 0}.
        Disciplinas.Add(ConstroiDisciplina(730, {4, 4, 0}, Componente.Cientifica)) 'Contabilidad

        ' 731, 604, 732 and 733 carry the same arrays in course 524.
        Disciplinas.Add(ConstroiDisciplina(731, {4, 5, 5}, Componente.TecnicaTecnologicaPratica)) 'Fundamentos de Gestão e das Organizações
        Disciplinas.Add(ConstroiDisciplina(604, {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Introdução à Economia 
        Disciplinas.Add(ConstroiDisciplina(732, {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Estatística
        Disciplinas.Add(ConstroiDisciplina(733, {0, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Informática Aplicada
        Disciplinas.Add(ConstroiDisciplina(734, {3, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Contabilidade Ordenação e Elaboração de Documentos
        ' 734, 735 and 736 appear in no other course in this file.
        Disciplinas.Add(ConstroiDisciplina(735, {3, 0, 0}, Componente.TecnicaTecnologicaPratica)) 'Operações Bancárias 
        Disciplinas.Add(ConstroiDisciplina(736, {0, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Contabilidade Organizada por Computador
        Disciplinas.Add(ConstroiDisciplina(227, {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Estágio                  
    End Sub
End Class

Public Class CursoTecnicoAdministracaoPublicaAdministracaoServicos
    Inherits Curso
    Public Shared Instance As New CursoTecnicoAdministracaoPublicaAdministracaoServicos
    Public Sub New()
        ' 522 shares the Sociocultural block, but 30 under Cientifica and 737, 481 and 273 under
        ' TecnicaTecnologicaPratica appear only in this course.
        ID = 522
        Nome = "Curso: Técnico de Administração Pública"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Administração e Serviços"
        Disciplinas.Add(ConstroiDisciplina(168, {3, 3, 0}, Componente.Sociocultural)) 'L1 - Português
        Disciplinas.Add(ConstroiDisciplina(13, {3, 3, 0}, Componente.Sociocultural)) 'L?
        Disciplinas.Add(ConstroiDisciplina(14, {3, 3, 0}, Componente.Sociocultural)) 'L2 - Inglês
        Disciplinas.Add(ConstroiDisciplina(729, {2, 2, 0}, Componente.Sociocultural)) 'Filisophy 
        Disciplinas.Add(ConstroiDisciplina(20, {2, 2, 0}, Componente.Sociocultural)) 'Ed. Fisica 

        Disciplinas.Add(ConstroiDisciplina(5, {4, 4, 4}, Componente.Cientifica)) 'English
        Disciplinas.Add(ConstroiDisciplina(359, {3, 0, 0}, Componente.Cientifica)) 'TIC
        ' 30 is {3, 0, 0}, the same as 359 just above.
        Disciplinas.Add(ConstroiDisciplina(30, {3, 0, 0}, Componente.Cientifica)) 'Public Law
        Disciplinas.Add(ConstroiDisciplina(196, {2, 3, 0}, Componente.Cientifica)) 'Ecologia 
        Disciplinas.Add(ConstroiDisciplina(207, {0, 0, 3}, Componente.Cientifica)) 'Matematica

        Disciplinas.Add(ConstroiDisciplina(737, {3, 3, 4}, Componente.TecnicaTecnologicaPratica)) 'Management 
        Disciplinas.Add(ConstroiDisciplina(738, {3, 4, 0}, Componente.TecnicaTecnologicaPratica)) 'Organization and Methods 
        Disciplinas.Add(ConstroiDisciplina(481, {4, 4, 0}, Componente.TecnicaTecnologicaPratica)) 'Economia 
        ' 733 has its value third here and in 525, but second in 521 and 524.
        Disciplinas.Add(ConstroiDisciplina(733, {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Informática Aplicada 
        ' 739 is also in course 524, where it is {3, 3, 0}.
        Disciplinas.Add(ConstroiDisciplina(739, {3, 3, 3}, Componente.TecnicaTecnologicaPratica)) 'Organização e Documentação de Arquivos 
        ' 740 gets {3, 0, 6} here but {4, 4, 0} in course 523.
        Disciplinas.Add(ConstroiDisciplina(740, {3, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Direito Adminstrativo 
        Disciplinas.Add(ConstroiDisciplina(273, {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Treinamento de Secretariado 
        Disciplinas.Add(ConstroiDisciplina(227, {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Estágio                  
    End Sub
End Class

Public Class CursoTecnicoEstatisticaPlaneamentodministracaoServicos
    Inherits Curso
    Public Shared Instance As New CursoTecnicoEstatisticaPlaneamentodministracaoServicos
    Public Sub New()
        ' 523 uses none of 730, 731, 604 or 733, and ids 741 and 743 to 746 appear in no other
        ' course.
        ID = 523
        Nome = "Curso: Técnico de Estatística e Planeamento"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Administração e Serviços"
        Disciplinas.Add(ConstroiDisciplina(168, {3, 3, 0}, Componente.Sociocultural)) 'L1 - Português
        Disciplinas.Add(ConstroiDisciplina(13, {3, 3, 0}, Componente.Sociocultural)) 'L?
        Disciplinas.Add(ConstroiDisciplina(14, {3, 3, 0}, Componente.Sociocultural)) 'L2 - Inglês
        Disciplinas.Add(ConstroiDisciplina(729, {2, 2, 0}, Componente.Sociocultural)) 'Filisophy 
        Disciplinas.Add(ConstroiDisciplina(20, {2, 2, 0}, Componente.Sociocultural)) 'Ed.Fisica

        Disciplinas.Add(ConstroiDisciplina(5, {5, 4, 5}, Componente.Cientifica)) 'English
        Disciplinas.Add(ConstroiDisciplina(196, {2, 3, 0}, Componente.Cientifica)) 'Ecologia 
        Disciplinas.Add(ConstroiDisciplina(359, {4, 0, 0}, Componente.Cientifica)) 'TIC
        Disciplinas.Add(ConstroiDisciplina(741, {0, 3, 4}, Componente.Cientifica)) 'Statistics and Methods of Analysis
        ' 207 is {0, 0, 3} here, as in 522 and 524.
        Disciplinas.Add(ConstroiDisciplina(207, {0, 0, 3}, Componente.Cientifica)) 'Matematica

        Disciplinas.Add(ConstroiDisciplina(740, {4, 4, 0}, Componente.TecnicaTecnologicaPratica)) 'Direito Adminstrativo 
        Disciplinas.Add(ConstroiDisciplina(743, {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Organização das Atividades de Estatísticas 
        ' 744 is the only TecnicaTecnologicaPratica entry in this course with all three values
        ' nonzero.
        Disciplinas.Add(ConstroiDisciplina(744, {3, 4, 4}, Componente.TecnicaTecnologicaPratica)) 'Técnicas Estatísticas e de Amostragem 
        Disciplinas.Add(ConstroiDisciplina(745, {0, 3, 6}, Componente.TecnicaTecnologicaPratica)) 'Técnicas de Análise Estudos e Inquéritos 
        Disciplinas.Add(ConstroiDisciplina(746, {4, 4, 0}, Componente.TecnicaTecnologicaPratica)) 'Ciências Sociais e Instituto de Estatística 
        Disciplinas.Add(ConstroiDisciplina(227, {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Estágio                  
    End Sub
End Class

Public Class CursoTecnicoContabilidadeGestaoAdministracaoServicos
    Inherits Curso
    Public Shared Instance As New CursoTecnicoContabilidadeGestaoAdministracaoServicos
    Public Sub New()
        ' 524 repeats course 521's arrays for the Sociocultural entries, 5, 730, 731, 604, 733 and
        ' 732. It moves 207 and 359 to the opposite end of the array, adds 271 and 739, and has no
        ' 734, 735 or 736.
        ID = 524
        Nome = "Curso: Técnico de Contabilidade e Gestão"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Administração e Serviços"
        Disciplinas.Add(ConstroiDisciplina(168, {3, 3, 0}, Componente.Sociocultural)) 'L1 - Português
        Disciplinas.Add(ConstroiDisciplina(13, {3, 3, 0}, Componente.Sociocultural)) 'L?
        Disciplinas.Add(ConstroiDisciplina(14, {3, 3, 0}, Componente.Sociocultural)) 'L2 - Inglês
        Disciplinas.Add(ConstroiDisciplina(729, {2, 2, 0}, Componente.Sociocultural)) 'Filisophy 
        Disciplinas.Add(ConstroiDisciplina(20, {2, 2, 0}, Componente.Sociocultural)) 'Ed. Fisica

        Disciplinas.Add(ConstroiDisciplina(5, {5, 4, 5}, Componente.Cientifica)) 'English
        Disciplinas.Add(ConstroiDisciplina(196, {0, 0, 3}, Componente.Cientifica)) 'Ecologia 
        Disciplinas.Add(ConstroiDisciplina(359, {3, 0, 0}, Componente.Cientifica)) 'TIC
        Disciplinas.Add(ConstroiDisciplina(207, {0, 0, 3}, Componente.Cientifica)) 'Matematica
        Disciplinas.Add(ConstroiDisciplina(730, {4, 4, 0}, Componente.Cientifica)) 'Contabilidade

        Disciplinas.Add(ConstroiDisciplina(731, {4, 5, 5}, Componente.TecnicaTecnologicaPratica)) 'Fundamentos de Gestão e das Organizações
        Disciplinas.Add(ConstroiDisciplina(604, {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Introdução à Economia 
        Disciplinas.Add(ConstroiDisciplina(733, {0, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Informática Aplicada 
        Disciplinas.Add(ConstroiDisciplina(271, {3, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Contabilidade Ordenação e Elaboração de Documentos 
        Disciplinas.Add(ConstroiDisciplina(739, {3, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Organização e Documentação de Arquivos 
        Disciplinas.Add(ConstroiDisciplina(732, {0, 0, 4}, Componente.TecnicaTecnologicaPratica)) 'Estatística
        Disciplinas.Add(ConstroiDisciplina(227, {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Estágio        
    End Sub
End Class

Public Class CursoTecnicoSecretariadoAdministracaoServicos
    Inherits Curso
    Public Shared Instance As New CursoTecnicoSecretariadoAdministracaoServicos
    Public Sub New()
        ' 525 has no 207 or 196 entry and alone uses 70, 686, 748, 275 and 749 to 751.
        ID = 525
        Nome = "Curso: Técnico de Secretariado"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Administração e Serviços"
        Disciplinas.Add(ConstroiDisciplina(168, {3, 3, 0}, Componente.Sociocultural)) 'L1 - Português
        Disciplinas.Add(ConstroiDisciplina(13, {3, 3, 0}, Componente.Sociocultural)) 'L?
        Disciplinas.Add(ConstroiDisciplina(14, {3, 3, 0}, Componente.Sociocultural)) 'L2 - Inglês
        Disciplinas.Add(ConstroiDisciplina(729, {2, 2, 0}, Componente.Sociocultural)) 'Filisophy 
        Disciplinas.Add(ConstroiDisciplina(20, {2, 2, 0}, Componente.Sociocultural)) 'Ed.Fisica             

        Disciplinas.Add(ConstroiDisciplina(5, {4, 3, 4}, Componente.Cientifica)) 'English
        Disciplinas.Add(ConstroiDisciplina(13, {3, 3, 0}, Componente.Cientifica)) 'L?
        Disciplinas.Add(ConstroiDisciplina(359, {3, 0, 0}, Componente.Cientifica)) 'TIC
        ' 70 appears in all four ValidaOpcoes option lists, as does 207.
        Disciplinas.Add(ConstroiDisciplina(70, {0, 3, 3}, Componente.Cientifica)) 'French
        ' 686 has {2, 2, 2}, the same value in all three positions.
        Disciplinas.Add(ConstroiDisciplina(686, {2, 2, 2}, Componente.Cientifica)) 'Portuguese for French speaking students

        ' 738 has the same {3, 4, 0} as in course 522.
        Disciplinas.Add(ConstroiDisciplina(738, {3, 4, 0}, Componente.TecnicaTecnologicaPratica)) 'Organization and Methods 
        Disciplinas.Add(ConstroiDisciplina(733, {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Informática Aplicada 
        Disciplinas.Add(ConstroiDisciplina(748, {3, 3, 0}, Componente.TecnicaTecnologicaPratica)) 'Preparação e Organização de Documentos 
        Disciplinas.Add(ConstroiDisciplina(275, {4, 4, 5}, Componente.TecnicaTecnologicaPratica)) 'Linguas Modernas/Comunicação
        ' 749, 750 and 751 each set only the third value, like the closing 227 entry.
        Disciplinas.Add(ConstroiDisciplina(749, {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Alemao Nivel Elementar 
        Disciplinas.Add(ConstroiDisciplina(750, {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'Arabe Nivel Elementar 
        Disciplinas.Add(ConstroiDisciplina(751, {0, 0, 3}, Componente.TecnicaTecnologicaPratica)) 'China Nivel Elementar 
        Disciplinas.Add(ConstroiDisciplina(227, {0, 0, 6}, Componente.TecnicaTecnologicaPratica)) 'Estágio                  
    End Sub
End Class
End Namespace
