' Reads the subjects of one course that have difficulty categories, with their difficulties, and
' copies such rows into another course for a school year. GetAllData builds one SQL statement,
' runs it with course and year as parameters and flattens each result row into a
' CategoriaDificuldadeDisciplina. SaveCategoriasEDificultadesEntreCursos takes rows of that shape
' and creates, in the destination course, the categories and difficulties it does not already
' have. Existing records are loaded once up front, and records saved during the run are kept in
' lists so the same description is never saved twice.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports bd = MilaLia.Core.SQL
Imports d = MilaLia.Core.Shared

Namespace CategoriasDificuldadesApoioHelper

    Public Class CopiarService
        ''' <summary>
        ''' One flat row per subject, category and difficulty combination, so a category with three
        ''' difficulties appears as three rows sharing the same Categoria.
        ''' </summary>
        Public Class CategoriaDificuldadeDisciplina
            Public Property fkCurso As Integer
            Public Property fkMatriz As Integer
            Public Property fkDisciplina As Integer
            Public Property fkGrupo As Integer
            Public Property fkTipo As Integer
            Public Property disciplina As String
            Public Property Categoria As String
            Public Property Dificuldade As String
        End Class
        Public Shared Function GetAllData(fkCurso As Integer, AnoLectivo As Integer) As IEnumerable(Of CategoriaDificuldadeDisciplina)
            Dim res = New List(Of CopiarService.CategoriaDificuldadeDisciplina)
            Dim dtMat As DataTable
            ' The builder produces only the select list and the first two joins; the category and
            ' difficulty joins and the WHERE clause are appended as text below. The aliases
            ' Categoria and Dificuldade are the names the row loop reads.
            Dim strSql As String = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular, _
                                             MatrizCurricular.Columns.Fk_Curso, _
                                             MatrizCurricular.Columns.Fk_Disciplina, _
                                             MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                             Disciplina.Columns.NomeExtenso, _
                                             CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, _
                                             CategoriasDificuldade.DescricaoColumn.QualifiedName & " Categoria", _
                                             Dificuldade.DescricaoColumn.QualifiedName & " Dificuldade") _
                .From(MatrizCurricular.Schema) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .BuildSqlStatement()
            ' The INNER JOIN drops subjects with no category in the course, while the LEFT JOIN
            ' keeps categories without difficulties, giving a null Dificuldade. A category whose
            ' AnoLectivo is null matches every year.
            strSql = strSql & _
                "    INNER JOIN " & CategoriasDificuldade.Schema.QualifiedName & " ON " & CategoriasDificuldade.Fk_CursoColumn.QualifiedName & " = " & MatrizCurricular.Fk_CursoColumn.QualifiedName & " AND " & CategoriasDificuldade.Fk_DisciplinaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & vbCrLf & _
                "    LEFT JOIN " & Dificuldade.Schema.QualifiedName & " ON " & Dificuldade.Fk_CategoriaDificuldadeColumn.QualifiedName & " = " & CategoriasDificuldade.Pk_CategoriaDificuldadeColumn.QualifiedName & vbCrLf & _
                " WHERE " & MatrizCurricular.Fk_CursoColumn.QualifiedName & " = @fkCurso " & vbCrLf & _
                "    AND " & MatrizCurricular.Columns.DisciplinaActiva & " <> 0" & vbCrLf & _
                "    AND (" & CategoriasDificuldade.Columns.AnoLectivo & " IS NULL " & vbCrLf & _
                "        OR " & CategoriasDificuldade.Columns.AnoLectivo & " = @AnoLectivo)"
            ' Course and year go in as parameters rather than being concatenated into the text.
            dtMat = bd.Q(d.BdItem.DALENSINOBASICO, strSql, _
                bd.Parameter("fkCurso", fkCurso), _
                bd.Parameter("AnoLectivo", AnoLectivo))

            For Each dr As DataRow In dtMat.Rows
                ' Each column is read through Try with 0 or an empty string as the second
                ' argument, so a category with no difficulty reaches the save method as
                ' Dificuldade = "" and is skipped there.
                Dim _fkCurso As Integer = dr.Try(MatrizCurricular.Columns.Fk_Curso, 0)
                Dim _fkMatriz As Integer = dr.Try(MatrizCurricular.Columns.Pk_MatrizCurricular, 0)
                Dim _fkDisciplina As Integer = dr.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim _fkGrupo As Integer = dr.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim _fkTipo As Integer = dr.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                Dim _disciplina As String = dr.Try(Of String)(Disciplina.Columns.NomeExtenso, "")
                Dim _Categoria As String = dr.Try(Of String)("Categoria", "")
                Dim _Dificuldade As String = dr.Try(Of String)("Dificuldade", "")
                res.Add(New CategoriaDificuldadeDisciplina With {.fkCurso = _fkCurso, .fkMatriz = _fkMatriz, .fkDisciplina = _fkDisciplina, .fkGrupo = _fkGrupo, .fkTipo = _fkTipo, .disciplina = _disciplina, .Categoria = _Categoria, .Dificuldade = _Dificuldade})
            Next
            Return res
        End Function
        Public Shared Function SaveCategoriasEDificultadesEntreCursos(fkCursoDestino As Integer, AnoLectivo As Integer, nomeUser As String, lDisciplinasParaCopiar As IEnumerable(Of CategoriaDificuldadeDisciplina)) As Boolean
            ' Rows already belonging to the destination are removed first, so copying a course
            ' onto itself leaves nothing and returns False.
            lDisciplinasParaCopiar = lDisciplinasParaCopiar.Where(Function(x) x.fkCurso <> fkCursoDestino)

            ' False only for a zero course, a zero year or no rows left; otherwise the method
            ' returns True even when every record already existed.
            If Not (fkCursoDestino <> 0 AndAlso AnoLectivo <> 0) OrElse Not lDisciplinasParaCopiar.Any Then Return False

            ' Loaded once and never reloaded; records saved later are tracked in novasCat and
            ' novasDif instead.
            Dim ccd = CategoriasDificuldadesApoio.GetCategoriasExistentes(fkCursoDestino, AnoLectivo)

            Dim dd = CategoriasDificuldadesApoio.GetDificuldadesExistentes(ccd.Distinct(Of Integer)(Function(x) x.Pk_CategoriaDificuldade))
            Dim novasCat As New List(Of CategoriasDificuldade)
            Dim novasDif As New List(Of Dificuldade)

            ' The destination's curriculum rows, used to skip subject and group pairs the
            ' destination course does not teach.
            Dim dtmat As DataTable = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
                .From(MatrizCurricular.Schema) _
                .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(fkCursoDestino) _
                .ExecuteDataSet().Tables(0)

            ' Anonymous types with Key fields compare by value, so Distinct yields each subject
            ' and group pair once.
            For Each fkDi In lDisciplinasParaCopiar.Select(Function(d) New With {Key d.fkDisciplina, Key d.fkGrupo}).Distinct()
                Dim fkDisciplina = fkDi.fkDisciplina
                Dim fkGrupo = fkDi.fkGrupo

                If fkDisciplina = 0 Then Continue For
                ' For subject 12 in group 0 the filter reads Fk_Disciplina = 12 AND
                ' Fk_GrupoOpcaoDisciplinar = 0, matched against the in-memory table.
                Dim strfiltro As String = MatrizCurricular.Columns.Fk_Disciplina & " = " & fkDisciplina & " AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & fkGrupo
                Dim rowsfil = dtmat.Select(strfiltro)
                If rowsfil.Length = 0 Then Continue For
                ' Rows with a blank category are left out here, so they never create a category.
                Dim dSel = From d In lDisciplinasParaCopiar _
                           Where d.fkDisciplina = fkDisciplina AndAlso d.fkGrupo = fkGrupo AndAlso Not String.IsNullOrWhiteSpace(d.Categoria) _
                           Select New With {Key d.Categoria, Key d.Dificuldade} _
                           Distinct

                For Each Categoria As String In dSel.Distinct(Function(x) x.Categoria)
                    Dim descricao As String = Categoria
                    Dim isNew As Boolean = False
                    ' The lookup matches on subject and description only, ignoring case and group,
                    ' so two groups of the same subject share one category.
                    Dim cat = ccd.Concat(novasCat).FirstOrDefault(Function(x) x.Fk_Disciplina = fkDisciplina AndAlso String.Equals(x.Descricao, descricao, StringComparison.InvariantCultureIgnoreCase))
                    If IsNothing(cat) Then
                        cat = New CategoriasDificuldade
                        cat.AnoLectivo = AnoLectivo
                        cat.Fk_Curso = fkCursoDestino
                        cat.Fk_Disciplina = fkDisciplina
                        cat.Descricao = descricao
                        ' Kept in novasCat after saving so a later group of the same subject
                        ' reuses it instead of creating a duplicate.
                        cat.Save(nomeUser)
                        novasCat.Add(cat)
                        isNew = True
                    End If
                    ' Picks the difficulties for this category, skipping blank ones; here
                    ' descriptions are compared with =, while the save check below ignores case.
                    For Each Dificuldade As String In dSel.Where(Function(x) x.Categoria = descricao AndAlso Not String.IsNullOrWhiteSpace(x.Dificuldade)).Distinct(Function(x) x.Dificuldade)
                        Dim _desc As String = Dificuldade
                        ' A category created here has no earlier difficulties, so only those saved
                        ' in this run are checked. An existing category only gets difficulties whose
                        ' description, ignoring case, it does not already have.
                        Dim _tosave As Boolean = (isNew OrElse Not dd.Any(Function(x) x.Fk_CategoriaDificuldade = cat.Pk_CategoriaDificuldade AndAlso String.Equals(x.Descricao, _desc, StringComparison.InvariantCultureIgnoreCase))) AndAlso Not novasDif.Any(Function(x) x.Fk_CategoriaDificuldade = cat.Pk_CategoriaDificuldade AndAlso String.Equals(x.Descricao, _desc, StringComparison.InvariantCultureIgnoreCase))
                        If _tosave Then
                            Dim d As Dificuldade = New Dificuldade
                            d.Fk_CategoriaDificuldade = cat.Pk_CategoriaDificuldade
                            d.Descricao = _desc
                            d.Save(nomeUser)
                            novasDif.Add(d)
                        End If
                    Next
                Next
            Next
            ' Reached after all pairs are processed, whether or not anything new was saved.
            Return True
        End Function
    End Class

End Namespace
