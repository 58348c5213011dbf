Namespace EnsinoSecundario
    ''' <summary>
    ''' The curricula of the secondary courses.
    ''' </summary>
    Partial Public Class CurriculosService

        ''' <summary>
        ''' True for the regular secondary courses, those of the scientific-humanistic and the
        ''' technological programmes (by the course's Codigo_Interno); False for any other course
        ''' and for an unknown course.
        ''' </summary>
        Public Function VerificaCursoECientificoTecnologico(pkCurso As Integer) As Boolean
            Dim curso As New InovarDal.DALENSINOBASICO.Curso(pkCurso)
            If curso.IsNew Then Return False
            Return CodigosCursoSecundario.IsCientificoHumanistico(curso.Codigo_Interno) OrElse CodigosCursoSecundario.IsTecnologico(curso.Codigo_Interno)
        End Function

        ''' <summary>
        ''' The parameters of a secondary curricular matrix in a school year: they are stored with the basic ones
        ''' (ParametroCurriculoDisciplina of the basic-education database), so they are read the same way.
        ''' </summary>
        Public Function DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTOParametroCurriculoDisciplina)
            Return New EnsinoBasico.CurriculosService().DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular, anoLectivo)
        End Function

        ''' <summary>
        ''' The course of an enrolment: the course of the matrix lines offered to its class (a class reaches its course
        ''' through its curricular offers); a new (empty) Curso when the class has none.
        ''' </summary>
        Public Function DaCursoDaMatricula(pkMatricula As Integer) As InovarDal.DALENSINOBASICO.Curso
            Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
            Dim dt = InovarDal.DALENSINOBASICO.DB.Select("TOP 1 " & InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn.QualifiedName & " Fk_Curso") _
                     .From(InovarDal.DALENSINOBASICO.MatrizCurricular.Schema) _
                     .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                     .Where(InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(matricula.Fk_Turma) _
                     .ExecuteDataSet().Tables(0)
            Dim pkCurso As Integer = If(dt.Rows.Count = 0, 0, CInt(dt.Rows(0)("Fk_Curso")))
            Return New InovarDal.DALENSINOBASICO.Curso(pkCurso)
        End Function

        ''' <summary>
        ''' The subjects of a course: its curricular matrix lines with the subject's full name, in the matrix order.
        ''' </summary>
        Public Function DaListaDisciplinasSecundario(pkCurso As Integer) As List(Of DALDTOs.DTODisciplinasSecundario)
            Dim linhas = New InovarDal.DALENSINOBASICO.MatrizCurricularCollection() _
                .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, pkCurso) _
                .OrderByAsc(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem).Load()
            Return linhas.Select(Function(m) New DALDTOs.DTODisciplinasSecundario With {
                                     .Pk_MatrizCurricular = m.Pk_MatrizCurricular,
                                     .Fk_Disciplina = m.Fk_Disciplina,
                                     .NomeExtenso = New InovarDal.DALENSINOBASICO.Disciplina(m.Fk_Disciplina).NomeExtenso,
                                     .Fk_GrupoOpcaoDisciplinar = m.Fk_GrupoOpcaoDisciplinar}).ToList()
        End Function

    End Class
End Namespace
