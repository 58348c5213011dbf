Imports InovarDal
Imports MilaLia.Core.Shared

''' <summary>
''' The Portuguese School of Macau's own curricula: whether this installation is that school, which
''' courses are Macau's and which of their subjects are assessed qualitatively.
''' </summary>
Public Class MacauService

    ''' <summary>True when the school (key 1) has the Portuguese School of Macau's NIF.</summary>
    Public Shared Function IsMacau() As Boolean
        Return Trim(GLOBAL_.EscolaService.GetNIFEscola(1, AppItem.Inovar)) = NIFs.EscolaPortuguesaMacau
    End Function

    ''' <summary>True when a course with this internal code belongs to a Macau level.</summary>
    Public Shared Function IsCursoMacau(codigoInterno As Integer) As Boolean
        Return GetCodigosInternosCursosMacau().Contains(codigoInterno)
    End Function

    ''' <summary>
    ''' True when the subject is assessed qualitatively in a Macau course with this internal code.
    ''' </summary>
    Public Shared Function IsDisciplinaAvaliacaoQualitativa(codigoInternoCurso As Integer, idDisciplina As Integer) As Boolean
        If Not IsCursoMacau(codigoInternoCurso) Then Return False
        Dim idsCursos = New DALENSINOBASICO.CursoCollection() _
            .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno, codigoInternoCurso).Load() _
            .Select(Function(c) c.Pk_Curso).ToList()
        Return DaMatrizesQualitativas(idsCursos).Any(Function(m) m.Value = idDisciplina)
    End Function

    ''' <summary>True when the curriculum row is a qualitatively assessed subject of a Macau course.</summary>
    Public Shared Function IsDisciplinaAvaliacaoQualitativa(pkMatrizCurricular As Integer) As Boolean
        Return DaMatrizesQualitativas(DaIdsCursosMacau()).ContainsKey(pkMatrizCurricular)
    End Function

    ''' <summary>The subjects assessed qualitatively in any Macau course.</summary>
    Public Shared Function GetIdsDisciplinasAvaliacaoQualitativa() As List(Of Integer)
        Return DaMatrizesQualitativas(DaIdsCursosMacau()).Values.Distinct().ToList()
    End Function

    ' Rests on the course's level: a Macau course is one whose level (NivelEnsino) names Macau.
    Private Shared Function DaIdsNiveisMacau() As List(Of Integer)
        Return New DALMISI.NivelEnsinoCollection().Load() _
            .Where(Function(n) If(n.Designacao, "").IndexOf("Macau", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                               If(n.Abreviatura, "").IndexOf("Macau", StringComparison.OrdinalIgnoreCase) >= 0) _
            .Select(Function(n) n.Pk_NivelEnsino).ToList()
    End Function

    Private Shared Function DaCursosMacau() As List(Of DALENSINOBASICO.Curso)
        Dim niveis = DaIdsNiveisMacau()
        If niveis.Count = 0 Then Return New List(Of DALENSINOBASICO.Curso)
        Return New DALENSINOBASICO.CursoCollection() _
            .Where(DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino, SubSonic.Comparison.In, niveis).Load().ToList()
    End Function

    Private Shared Function DaIdsCursosMacau() As List(Of Integer)
        Return DaCursosMacau().Select(Function(c) c.Pk_Curso).ToList()
    End Function

    Private Shared Function GetCodigosInternosCursosMacau() As HashSet(Of Integer)
        Return New HashSet(Of Integer)(DaCursosMacau().Select(Function(c) c.Codigo_Interno))
    End Function

    ''' <summary>
    ''' Curriculum row key to subject key of the courses' rows with a year whose assessment type
    ''' is qualitative.
    ''' </summary>
    Private Shared Function DaMatrizesQualitativas(idsCursos As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim resultado As New Dictionary(Of Integer, Integer)
        If idsCursos.Count = 0 Then Return resultado
        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina) _
            .From(DALENSINOBASICO.MatrizCurricular.Schema) _
            .InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).In(idsCursos) _
            .And(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao).IsEqualTo(CInt(EnsinoBasico.TipoAvaliacao.TipoAvaliacao.Qualitativa)) _
            .ExecuteDataSet().Tables(0)
        For Each r As DataRow In dt.Rows
            resultado(CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular))) = CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina))
        Next
        Return resultado
    End Function

End Class
