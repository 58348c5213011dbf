' Builds the Técnico de Gestão Agrícola course record in the same training area, using the same
' Curso pattern. The constructor sets ID, name, level and area. It then appends subjects that
' ConstroiDisciplina builds from a Disciplina, a three-value Double array and a Componente. A
' shared Instance holds one prebuilt object.
Namespace Cursos
Public Class CursoTecnicoGestaoAgricolaAgriculturaPescaIndustriasAlimentares
    Inherits Curso

    ''' <summary>
    ''' The shared initializer runs the constructor once for this field when the type is
    ''' initialized.
    ''' </summary>
    Public Shared Instance As CursoTecnicoGestaoAgricolaAgriculturaPescaIndustriasAlimentares = New CursoTecnicoGestaoAgricolaAgriculturaPescaIndustriasAlimentares

    Public Sub New()
        ID = 529
        Nome = "Curso: Técnico de Gestão Agrícola"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Agricultura, Pescas e Industrias Alimentares"

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        ' The Cientifica group here has five subjects. Agronomia has a value only in the first
        ' position, while Economia and Zootecnia have one only in the third.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {4, 4, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Economia, New Double() {0, 0, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Agronomia, New Double() {4, 0, 0}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Zootecnia, New Double() {0, 0, 3}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.GeografiaAgraria, New Double() {3, 3, 0}, Componente.Cientifica))

        ' Topografia, Mecanização and AgriculturaResponsabilidadeSocialCooperativismo have 3 in
        ' all three positions. ConstrocoesGeometriaDescritiva and Cartografia start at zero, and
        ' ProducaoVegetal is non-zero only in the first position.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Topografia, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ConstrocoesGeometriaDescritiva, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Mecanização, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.AgriculturaResponsabilidadeSocialCooperativismo, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Cartografia, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProducaoVegetal, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))

        ' This entry sits apart from the other technical subjects but uses the same Componente.
        ' Its array, {0, 0, 6}, is identical to the one in the agro-food course.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub

End Class
End Namespace
