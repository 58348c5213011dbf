Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Public Class DominiosEParametrosIntercalaresTests

    Private Shared Function Parametro(pk As Integer, idArea As Integer, nome As String) As ParametroCurriculoDisciplina
        Return New ParametroCurriculoDisciplina With {.Pk_ParametroCurriculoDisciplina = pk, .Fk_AreaParametroCurriculoDisciplina = idArea, .Parametro = nome}
    End Function

    <Fact>
    Public Sub AnInterimReportListsTheMatrixDomainsWithTheStudentsGradesAndTheParametersWithoutDomainFirst()
        Dim matriz As New DTODominiosEParametros.ParametrosDominiosMatriz With {
            .D = New List(Of DTOAreasParametrosCurriculos) From {
                New DTOAreasParametrosCurriculos With {.Pk_AreaParametroCurriculoDisciplina = 2, .Codigo = "Atitudes", .OrdemArea = 2},
                New DTOAreasParametrosCurriculos With {.Pk_AreaParametroCurriculoDisciplina = 1, .Codigo = "Conhecimentos", .OrdemArea = 1}},
            .P = New List(Of ParametroCurriculoDisciplina) From {Parametro(10, 1, "Oralidade"), Parametro(11, 2, "Empenho"), Parametro(12, 0, "Assiduidade")}}
        Dim parametros As New List(Of ProfessorSintesesAvaliacaoIntercalar) From {
            New ProfessorSintesesAvaliacaoIntercalar With {.Pk_ProfessorSinteseAvaliacaoIntercalar = 7, .Fk_LinhaMatriculaNotasIntercalares = 5, .Fk_ParametroCurriculoDisciplina = 10, .Nota = "B", .NotaDescricao = "Bom", .NotaPositiva = True},
            New ProfessorSintesesAvaliacaoIntercalar With {.Pk_ProfessorSinteseAvaliacaoIntercalar = 8, .Fk_LinhaMatriculaNotasIntercalares = 6, .Fk_ParametroCurriculoDisciplina = 11, .Nota = "I"}}
        Dim dominios As New List(Of ProfessorSintesesDominiosAvaliacaoIntercalar) From {
            New ProfessorSintesesDominiosAvaliacaoIntercalar With {.Pk_ProfessorSinteseDominioAvaliacaoIntercalar = 3, .Fk_LinhaMatriculaNotasIntercalares = 5, .Fk_AreaParametroCurriculoDisciplina = 1, .Nota = "S", .NotaDescricao = "Satisfaz"}}

        Dim result = DominiosEParametrosIntercalares.BuildDominiosAluno(5, parametros, dominios, matriz, True)

        Assert.Equal({"Sem domínio", "Conhecimentos", "Atitudes"}, result.Select(Function(d) d.Dominio).ToArray())
        Assert.Equal("Assiduidade", result(0).Parametros.Single().Parametro)
        Assert.Equal(3, result(1).ID)
        Assert.Equal("Satisfaz", result(1).NotaDescritiva)
        Assert.Equal(7, result(1).Parametros.Single().ID)
        Assert.Equal("Bom", result(1).Parametros.Single().NotaDescritiva)
        ' Another line's grade is not this student's: the domain and its parameter come with ID 0.
        Assert.Equal(0, result(2).ID)
        Assert.Equal(0, result(2).Parametros.Single().ID)
        Assert.Equal("", result(2).Parametros.Single().Nota)

        Dim semDominioNoFim = DominiosEParametrosIntercalares.BuildDominiosAluno(5, parametros, dominios, matriz, False)
        Assert.Equal("Sem domínio", semDominioNoFim.Last().Dominio)
    End Sub

End Class
