Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace CalculoAverbSecundario

Partial Public Class MatrizSecCH

    Public Property CodigoCurso As Integer
    Public Property ListaMatrizes As New List(Of MatrizSecArticulado.Matriz)

    ''' <summary>
    ''' The course plan of a scientific-humanistic course: each subject of the official course with
    ''' this internal code, with the secondary years it is offered in; Nothing when there is no such
    ''' course.
    ''' </summary>
    Public Shared Function CarregaMatrizDoCurso(codigoInterno As Integer) As MatrizSecCH
        Dim matrizes = DaMatrizesDoCursoOficial(codigoInterno)
        If matrizes Is Nothing Then Return Nothing
        Dim m As New MatrizSecCH()
        m.CodigoCurso = codigoInterno
        m.ListaMatrizes.AddRange(matrizes)
        Return m
    End Function

    ''' <summary>
    ''' The year's outcome from the count of subjects admitted to exam and not passed, by the
    ''' general secondary grids (MatrizSecArticulado's, which the CIF rule already shares).
    ''' </summary>
    Public Shared Function CalculaAverbamentoMatricula(ano As Anos, nExames As Integer, nNegativas As Integer) As AverbFinalMatricula
        Return MatrizSecArticulado.CalculaAverbamentoMatricula(ano, nExames, nNegativas)
    End Function

    ''' <summary>
    ''' The years the subject is offered in; a subject not in the plan is looked up by its id
    ''' alone, and has no years when still not found.
    ''' </summary>
    Public Function DaListaAnosDisciplina(disciplina As DTODisciplina) As List(Of Anos)
        Return DaListaAnos(ListaMatrizes, disciplina)
    End Function

    Public Function DisciplinaOferecida(disciplina As DTODisciplina, ano As Anos) As Boolean
        Return DaListaAnosDisciplina(disciplina).Contains(ano)
    End Function

    ''' <summary>True when ano is the last year the subject is offered in.</summary>
    Public Function DisciplinaTerminal(disciplina As DTODisciplina, ano As Anos) As Boolean
        Dim anos = DaListaAnosDisciplina(disciplina)
        Return anos.Count > 0 AndAlso anos.Max() = ano
    End Function

    Friend Shared Function DaListaAnos(matrizes As List(Of MatrizSecArticulado.Matriz), disciplina As DTODisciplina) As List(Of Anos)
        For Each m In matrizes
            If m.Disciplina = disciplina Then Return m.ListaAnosOferecido
        Next
        For Each m In matrizes
            If m.Disciplina.ID = disciplina.ID Then Return m.ListaAnosOferecido
        Next
        Return New List(Of Anos)
    End Function

    ''' <summary>
    ''' The plan of the official course (CursoOficial) with this internal code, from its curriculum:
    ''' each matrix row's subject, option group and secondary subject type, offered in the years
    ''' (10th to 12th) whose distribution has hours; Nothing when there is no such course.
    ''' </summary>
    ''' <remarks>Rests on the curricular tables: a course copied from the official one gets a distribution row for every year, with hours only in the years the subject is taught.</remarks>
    Friend Shared Function DaMatrizesDoCursoOficial(codigoInterno As Integer) As List(Of MatrizSecArticulado.Matriz)
        Dim idCurso = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Curso.Columns.Pk_Curso) _
            .From(DALENSINOBASICO.Curso.Schema) _
            .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codigoInterno) _
            .And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0) _
            .OrderAsc(DALENSINOBASICO.Curso.Columns.Pk_Curso) _
            .ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)
        If idCurso = 0 Then Return Nothing

        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " PK",
                                           DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Disciplina",
                                           DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Grupo",
                                           DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " Tipo",
                                           DALENSINOBASICO.DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " Ano",
                                           DALENSINOBASICO.DistribuicaoCurricular.CargaHorariaColumn.QualifiedName & " Carga") _
            .From(DALENSINOBASICO.MatrizCurricular.Schema) _
            .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .LeftOuterJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
            .OrderAsc(DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName) _
            .ExecuteDataSet().Tables(0)

        Dim chaves As New List(Of Integer)
        Dim porMatriz As New Dictionary(Of Integer, Tuple(Of DTODisciplina, List(Of Anos)))
        For Each r As DataRow In dt.Rows
            Dim pk = r.Try("PK", 0)
            If Not porMatriz.ContainsKey(pk) Then
                chaves.Add(pk)
                porMatriz(pk) = Tuple.Create(New DTODisciplina(r.Try("Disciplina", 0), r.Try("Grupo", 0), r.Try("Tipo", 0)), New List(Of Anos))
            End If
            Dim ano = r.Try("Ano", 0)
            If r.Try("Carga", 0.0) > 0 AndAlso [Enum].IsDefined(GetType(Anos), ano) AndAlso Not porMatriz(pk).Item2.Contains(CType(ano, Anos)) Then
                porMatriz(pk).Item2.Add(CType(ano, Anos))
            End If
        Next

        Return chaves.Select(Function(pk) New MatrizSecArticulado.Matriz(porMatriz(pk).Item1.ID, porMatriz(pk).Item1.IDGrupo, porMatriz(pk).Item1.IDTipo,
                                                                      porMatriz(pk).Item2.OrderBy(Function(a) a))).ToList()
    End Function

End Class

''' <summary>
''' The course plan and year-outcome rule of a technological secondary course, read as the
''' scientific-humanistic ones are (MatrizSecCH).
''' </summary>
Public Class MatrizSecCT

    Public Property CodigoCurso As Integer
    Public Property ListaMatrizes As New List(Of MatrizSecArticulado.Matriz)

    Private Sub New()
    End Sub

    ''' <summary>The plan of the official course with this internal code; Nothing when there is none.</summary>
    Public Shared Function CarregaMatrizDoCurso(codigoInterno As Integer) As MatrizSecCT
        Dim matrizes = MatrizSecCH.DaMatrizesDoCursoOficial(codigoInterno)
        If matrizes Is Nothing Then Return Nothing
        Dim m As New MatrizSecCT()
        m.CodigoCurso = codigoInterno
        m.ListaMatrizes.AddRange(matrizes)
        Return m
    End Function

    Public Shared Function CalculaAverbamentoMatricula(ano As Anos, nExames As Integer, nNegativas As Integer) As AverbFinalMatricula
        Return MatrizSecArticulado.CalculaAverbamentoMatricula(ano, nExames, nNegativas)
    End Function

    Public Function DaListaAnosDisciplina(disciplina As DTODisciplina) As List(Of Anos)
        Return MatrizSecCH.DaListaAnos(ListaMatrizes, disciplina)
    End Function

    Public Function DisciplinaOferecida(disciplina As DTODisciplina, ano As Anos) As Boolean
        Return DaListaAnosDisciplina(disciplina).Contains(ano)
    End Function

    Public Function DisciplinaTerminal(disciplina As DTODisciplina, ano As Anos) As Boolean
        Dim anos = DaListaAnosDisciplina(disciplina)
        Return anos.Count > 0 AndAlso anos.Max() = ano
    End Function

End Class

End Namespace
