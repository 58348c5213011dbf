Namespace Cursos
''' <summary>
''' Social communication course, ID 531. Weekly hours per year: Sociocultural 13, 13, 0; Cientifica
''' 16, 12, 0; TecnicaTecnologicaPratica 10, 14, 21; total 39, 39, 21.
''' </summary>
Public Class CursoTecnicoComunicacaoSocialComunicacaoInformacao
    Inherits Curso

    ''' <summary>
    ''' Shared field built by the type initializer, so the subject list below is assembled once, on
    ''' first use of the class, and then reused. New stays public, so every further New call builds
    ''' its own separate set of entries.
    ''' </summary>
    Public Shared Instance As CursoTecnicoComunicacaoSocialComunicacaoInformacao = New CursoTecnicoComunicacaoSocialComunicacaoInformacao

    ''' <summary>
    ''' Each ConstroiDisciplina call adds one entry to the inherited Disciplinas, in the order
    ''' written. Each Double array holds weekly hours for years 1, 2 and 3 by position, and a 0
    ''' means the subject is not taught that year. Disciplinas must already exist when this body
    ''' runs, because the base constructor runs first.
    ''' </summary>
    Public Sub New()
        ' 531 differs from the IDs of the other seven courses in this document.
        ID = 531
        Nome = "Curso: Técnico de Comunicação Social"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Comunicação e Informação"

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        ' No Cientifica entry in this course has hours in year 3, so year 3 holds technical
        ' subjects only. MatematicaBasica drops from 5 to 2 hours in year 2 and stops after that.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {5, 2, 0}, Componente.Cientifica))
        ' LnguaEstrangeiraII was already added under Sociocultural. This second call makes a
        ' separate entry, so in year 2 the subject counts 3 hours there and 2 here, 5 in all.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {0, 2, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Agronomia, New Double() {0, 2, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Economia, New Double() {3, 2, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Zootecnia, New Double() {4, 2, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.CulturaDaInformação, New Double() {4, 2, 0}, Componente.Cientifica))

        ' Technical hours by year: 4 + TecnicasMultimedia 3 + JornalismoInformacao 3 = 10 in year
        ' 1. Year 2 is 5 + Qualidade 3 + TecnicasMultimedia 3 + RelacoesPublicas 3 = 14. Year 3 is
        ' 5 + Marketing 6 + AtendimentoComunicacao 4 + workplace training 6 = 21.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ComunicacaoAdministrativa, New Double() {4, 5, 5}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Marketing, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.AtendimentoComunicacao, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Qualidade, New Double() {0, 3, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnicasMultimedia, New Double() {3, 3, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.JornalismoInformacao, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.RelacoesPublicas, New Double() {0, 3, 0}, Componente.TecnicaTecnologicaPratica))

        ' Workplace training accounts for 6 of the 21 hours in year 3.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub

End Class
End Namespace
