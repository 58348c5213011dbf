Namespace Cursos
''' <summary>
''' Draughtsman-designer course, ID 534. Weekly hours per year: Sociocultural 13, 13, 0; Cientifica
''' 9, 9, 11; TecnicaTecnologicaPratica 12, 13, 21; total 34, 35, 32.
''' </summary>
Public Class CursoTecnicoDesenhadorProjectistaConstrucaoCivil
    Inherits Curso

    ''' <summary>
    ''' One shared copy, created when the class is first used. Reading Instance never rebuilds the
    ''' subject list, but calling New does.
    ''' </summary>
    Public Shared Instance As CursoTecnicoDesenhadorProjectistaConstrucaoCivil = New CursoTecnicoDesenhadorProjectistaConstrucaoCivil

    Public Sub New()
        ' The AreaFormacao set below is the same as in course 533, so that string cannot tell the
        ' two apart; ID and Nome can.
        ID = 534
        Nome = "Curso: Técnico Desenhador Projectista"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Construção Civil"

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        ' MatematicaBasica is the only Cientifica entry taught in all three years. Year 3 science
        ' is 5 + Eletronica 4 + QuimicaAnaliticaInstrumental 2 = 11, since Fisica and Informatica
        ' have ended.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {4, 4, 5}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Fisica, New Double() {3, 3, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Eletronica, New Double() {0, 0, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Informatica, New Double() {2, 2, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.QuimicaAnaliticaInstrumental, New Double() {0, 0, 2}, Componente.Cientifica))

        ' TecnologiaConstrocao carries most of the technical hours: 5, 6 and 6 of the 12, 13 and
        ' 21.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiaConstrocao, New Double() {5, 6, 6}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.SegurancaHGSO, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProcessoArquitectonico, New Double() {0, 0, 2}, Componente.TecnicaTecnologicaPratica))
        ' OrçamentacaoMedicacao and SegurancaHGSO keep a flat 4 and 3 hours each year. The rise
        ' from 12 to 21 technical hours therefore comes from TecnologiaConstrocao,
        ' ProcessoArquitectonico and workplace training: 12 + 1 + 2 + 6 = 21.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.OrçamentacaoMedicacao, New Double() {4, 4, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub


End Class
End Namespace
