Imports EB = InovarDal.DALENSINOBASICO

Namespace EnsinoBasico

    Partial Public Class ReplicaDominiosEParametrosServices

        ''' <summary>
        ''' A subject of a course's curricular matrix: the subject, its option group, the matrix row, the subject type
        ''' (CorrespondenciaTipoDisciplinasSecundario, 0 without one, as CopyParametrosEDominiosService reads it) and its name.
        ''' </summary>
        Public Class rDisciplinaParametro
            Public Property idDisciplina As Integer
            Public Property idGrupo As Integer
            Public Property idMatriz As Integer
            Public Property idTipo As Integer
            Public Property disciplina As String
        End Class

        ''' <summary>
        ''' The subjects of the course's curricular matrix, one per matrix row (and subject type), in the matrix's order.
        ''' </summary>
        Public Shared Function GetDisciplinas(ByVal pkCurso As Integer) As List(Of rDisciplinaParametro)
            Dim dt As DataTable = EB.DB.Select(EB.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " Pk_MatrizCurricular",
                                            EB.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                            EB.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                                            EB.CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " Fk_TipoDisciplina",
                                            EB.Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso") _
                .From(EB.MatrizCurricular.Schema) _
                .InnerJoin(EB.Disciplina.Pk_DisciplinaColumn, EB.MatrizCurricular.Fk_DisciplinaColumn) _
                .LeftOuterJoin(EB.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, EB.MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(EB.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                .OrderAsc(EB.MatrizCurricular.OrdemColumn.QualifiedName) _
                .ExecuteDataSet().Tables(0)
            Return (From r As DataRow In dt.Rows
                    Select New rDisciplinaParametro With {
                        .idDisciplina = r.Try("Fk_Disciplina", 0),
                        .idGrupo = r.Try("Fk_GrupoOpcaoDisciplinar", 0),
                        .idMatriz = r.Try("Pk_MatrizCurricular", 0),
                        .idTipo = r.Try("Fk_TipoDisciplina", 0),
                        .disciplina = r.Try("NomeExtenso", "")}).ToList()
        End Function

    End Class

End Namespace
