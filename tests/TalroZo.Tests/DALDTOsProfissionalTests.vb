Imports TalroZo.GLOBAL_.DALDTOsProfissional

Public Class DALDTOsProfissionalTests

    <Fact>
    Public Sub GradesWithNoDateOrObservationAreEqualAndHashAlike()
        Dim a As New DTOHabilitacaoNotasParaEquivalencia With {.PK_Curso = 1, .PK_Disciplina = 2, .Disciplina = "Português", .Modulo = "M1", .Nota = "14"}
        Dim b As New DTOHabilitacaoNotasParaEquivalencia With {.PK_Curso = 1, .PK_Disciplina = 2, .Disciplina = "Português", .Modulo = "M1", .Nota = "14"}

        ' Both objects set the same fields and leave date and observation unset. Equals and
        ' GetHashCode must agree for them to work as set or dictionary keys.
        Assert.True(a.Equals(b))
        Assert.Equal(a.GetHashCode(), b.GetHashCode())
    End Sub

    <Fact>
    Public Sub AModuleWithoutClassNameIsKeptOnceInASet()
        ' Two modules with the same PK_Matricula and nothing else set collapse to one through the
        ' type's equality.
        Dim modulos As New HashSet(Of DTOModulosSemNotas) From {New DTOModulosSemNotas With {.PK_Matricula = 1}, New DTOModulosSemNotas With {.PK_Matricula = 1}}

        Assert.Single(modulos)
    End Sub

End Class
