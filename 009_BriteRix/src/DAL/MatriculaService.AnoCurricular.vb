Namespace DAL
    Partial Public Class MatriculaService

        ''' <summary>
        ''' DaModulosMatriculaDisciplinaDosAnosTurmasDataSet under the AnoCurricular123 setting, which only
        ''' names the course years (UtilService.GetDescricaoAnoCurricular); the module rows carry no year,
        ''' so they are the same.
        ''' </summary>
        Public Function DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(ByVal IDLinhaMatricula As Integer, ByVal IDOfertaCurricular As Integer, ByVal PKAluno As Integer, ByVal IDDisciplina As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal AnoCurricular123 As Boolean) As DataSet
            Return DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(IDLinhaMatricula, IDOfertaCurricular, PKAluno, IDDisciplina, OrdemNaturalModulos)
        End Function

    End Class
End Namespace
