Namespace Cursos
''' <summary>
''' Civil works course, ID 533. Weekly hours per year: Sociocultural 13, 13, 0; Cientifica 13, 13,
''' 8; TecnicaTecnologicaPratica 12, 5, 21; total 38, 31, 29.
''' </summary>
Public Class CursoTecnicoObrasConstrucaoCivilConstrocaoCivil
    Inherits Curso

    ''' <summary>
    ''' Shared object for this course, built once on first use of the class and reused on every
    ''' read.
    ''' </summary>
    Public Shared Instance As CursoTecnicoObrasConstrucaoCivilConstrocaoCivil = New CursoTecnicoObrasConstrucaoCivilConstrocaoCivil

    Public Sub New()
        ID = 533
        Nome = "Curso: Técnico Obras de Construção Civil"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        ' This AreaFormacao is the same as in course 534, so grouping courses by area puts both of
        ' them together.
        AreaFormacao = "Construção Civil"

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        ' Cientifica stays at 13 in years 1 and 2 because every entry here repeats its year-1
        ' hours in year 2. In year 3 only MatematicaBasica 4 and Eletronica 4 remain, 8 in all.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {4, 4, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Fisica, New Double() {3, 3, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Eletronica, New Double() {0, 0, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Informatica, New Double() {3, 3, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.QuimicaAnaliticaInstrumental, New Double() {3, 3, 0}, Componente.Cientifica))

        ' Year 3 technical hours are 5 + SegurancaHGSO 6 + ProcessoArquitectonico 4 + workplace
        ' training 6 = 21. SegurancaHGSO comes back after its year-2 gap.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiaConstrocao, New Double() {2, 2, 5}, Componente.TecnicaTecnologicaPratica))
        ' SegurancaHGSO skips year 2, and OrçamentacaoMedicacao is taught in year 1 only. Together
        ' they drop technical hours to 2 + 3 = 5 in year 2.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.SegurancaHGSO, New Double() {4, 0, 6}, Componente.TecnicaTecnologicaPratica))
        ' ProcessoArquitectonico runs 3, 3, 4 here against 0, 0, 2 in course 534, since each
        ' course sets its own hours per entry.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProcessoArquitectonico, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.OrçamentacaoMedicacao, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub

End Class
End Namespace
