Namespace Cursos
''' <summary>
''' Business management course, ID 526. Weekly hours per year: Sociocultural 13, 13, 0; Cientifica
''' 13, 11, 8; TecnicaTecnologicaPratica 6, 11, 24; total 32, 35, 32.
''' </summary>
Public Class CursoTecnicoGestaoEmpresarialAdministracaoServicos
    Inherits Curso

    ''' <summary>
    ''' Shared instance built once when the class is first touched, holding the fully populated
    ''' subject list.
    ''' </summary>
    Public Shared Instance As CursoTecnicoGestaoEmpresarialAdministracaoServicos = New CursoTecnicoGestaoEmpresarialAdministracaoServicos

    Public Sub New()
        ID = 526
        Nome = "Curso: Técnico de Gestão Empresarial"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Administração e Serviços"

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        ' Cientifica by year: 5 + Economia 4 + TecnologiasInformacaoComunicacao 4 = 13 in year 1.
        ' Year 2 is 4 + Geografia 3 + 4 = 11. Year 3 is 5 + Psicologia 3 = 8.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {5, 4, 5}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Geografia, New Double() {0, 3, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Economia, New Double() {4, 0, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Psicologia, New Double() {0, 0, 3}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiasInformacaoComunicacao, New Double() {4, 4, 0}, Componente.Cientifica))

        ' Gestão is the only technical subject taught in all three years. The others start or
        ' stop, so the technical load grows from 6 hours to 24.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Gestão, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
        ' Year 1 technical hours come from Gestão 3, ComunicacaoAdministrativa 3 and Qualidade 3,
        ' 9 in all, so year 1 totals 13 + 13 + 9 = 35. Year 2 is Gestão 3 + 4 +
        ' OperacoesComunicacaoOrganizacoes 4 = 11.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ComunicacaoAdministrativa, New Double() {3, 4, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.OperacoesComunicacaoOrganizacoes, New Double() {0, 4, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Qualidade, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProjetoTecnologico, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        ' AtendimentoComunicacao, TecnicasArquivo and Marketing each add 4 in year 3 only. With
        ' Gestão 3 and ProjetoTecnologico 3, year 3 comes to 3 + 3 + 12 + 6 = 24.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.AtendimentoComunicacao, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnicasArquivo, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
        ' Marketing gets 6 hours in course 531 but 4 here, because hours are set per entry in each
        ' course, not per subject.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Marketing, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
        ' Workplace training accounts for 6 of the 24 technical hours in year 3.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub

End Class
End Namespace
