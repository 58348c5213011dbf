' Builds the Técnico Agro-Alimentar course record as a Curso subclass. The constructor sets the
' identity fields and then appends its subjects. Each subject comes from ConstroiDisciplina, which
' is given a Disciplina value, a three-number Double array and a Componente. The appends run
' grouped by component.
Namespace Cursos
Public Class CursoTecnicoAgroAlimentarAgriculturaPescasIndustriasAlimentares
    Inherits Curso

    ''' <summary>
    ''' The shared field initializer creates this object, so the constructor below runs for it when
    ''' the type is initialized. Other code can still make more objects, because the constructor is
    ''' Public.
    ''' </summary>
    Public Shared Instance As CursoTecnicoAgroAlimentarAgriculturaPescasIndustriasAlimentares = New CursoTecnicoAgroAlimentarAgriculturaPescasIndustriasAlimentares

    Public Sub New()
        ' The sibling Gestão Agrícola course in this namespace uses ID 529.
        ID = 528
        Nome = "Curso: Técnico Agro-Alimentar"
        Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
        AreaFormacao = "Agricultura, Pescas e Industrias Alimentares"

        ' The appends fall into three groups: five Sociocultural, four Cientifica, then nine
        ' TecnicaTecnologicaPratica. Every array here has exactly three entries.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Portugues, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraI, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.LnguaEstrangeiraII, New Double() {3, 3, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.HistoriaCidadania, New Double() {2, 2, 0}, Componente.Sociocultural))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.Filosofia, New Double() {2, 2, 0}, Componente.Sociocultural))

        Disciplinas.Add(ConstroiDisciplina(Disciplina.MatematicaBasica, New Double() {4, 4, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.GeoGrafiaAplicadaAgricultura, New Double() {3, 3, 0}, Componente.Cientifica))
        ' This is the only Cientifica entry that is zero in the first two positions and non-zero
        ' only in the third. Several technical subjects below share that pattern.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiasInformacao, New Double() {0, 0, 4}, Componente.Cientifica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.OrganizacaoGestaoEmpresas, New Double() {3, 3, 0}, Componente.Cientifica))

        Disciplinas.Add(ConstroiDisciplina(Disciplina.Biologia, New Double() {2, 2, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.AdministracaoGestaoEmpresasAgricolas, New Double() {3, 3, 0}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.ProducaoPrimáriaAgricolaEntreposto, New Double() {3, 3, 0}, Componente.TecnicaTecnologicaPratica))
        ' This is the only technical subject with non-zero values in all three positions.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.QuimicaAnaliticaInstrumentalAplicadaIndustriasAlimentares, New Double() {4, 4, 3}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TranspormacaoTransformacaoPescado, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiasFrutasHortícolasCereaisTuberculos, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.TecnologiasLeitesCarness, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
        Disciplinas.Add(ConstroiDisciplina(Disciplina.RedimentoRealtividadeHortafrutiCultura, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
        ' At 6, in the third position only, this is the largest single value in this course.
        Disciplinas.Add(ConstroiDisciplina(Disciplina.FormacaoEmContexoTrabalho, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))

    End Sub


End Class
End Namespace
