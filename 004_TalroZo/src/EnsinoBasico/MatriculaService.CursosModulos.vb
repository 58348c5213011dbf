Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports LinhaMatricula = InovarDal.DALENSINOBASICO.LinhaMatricula

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>A student's vocational course with its subjects' module grades (EB165's course record).</summary>
        Public Class CursoComDetalhesDasAvaliacoesPorModulo
            Public Property PK_Curso As Integer
            ''' <summary>
            ''' Text members start as "" so readers get an empty string rather than Nothing when no
            ''' data fills them.
            ''' </summary>
            Public Property Curso As String = ""
            Public Property PK_NivelEnsino As Integer
            Public Property AnoLectivoInicio As Integer
            Public Property AnoLectivoFim As Integer
            ''' <summary>
            ''' The lists are created up front so the building code can Add without null checks.
            ''' </summary>
            Public Property Turmas As New List(Of TurmaDoCurso)
            Public Property Disciplinas As New List(Of DisciplinaComModulos)
            Public Property NotaPAF As Double
            Public Property NomePAF As String = ""
            ''' <summary>
            ''' This keeps the default Date when the student has no PAF record.
            ''' </summary>
            Public Property DataConclusao As Date
            ''' <summary>
            ''' This stays 0 when no subject of the course got a classification.
            ''' </summary>
            Public Property MediaCurso As Double
        End Class

        Public Class TurmaDoCurso
            Public Property PK_Matricula As Integer
            Public Property PK_Turma As Integer
            Public Property AnoLectivo As Integer
        End Class

        Public Class DisciplinaComModulos
            Public Property PK_Disciplina As Integer
            Public Property Nome As String = ""
            ''' <summary>
            ''' This stays 0 unless every module of the subject has a numeric grade.
            ''' </summary>
            Public Property Classificacao As Double
            ''' <summary>
            ''' The situation comes from the last enrolment line read for this subject, which is the
            ''' latest school year.
            ''' </summary>
            Public Property PK_SituacaoDisciplina As Integer
            Public Property Modulos As New List(Of ModuloAvaliado)
        End Class

        Public Class ModuloAvaliado
            Public Property NumeroModulo As String = ""
            Public Property Nota As String = ""
            Public Property DataAvaliacao As String = ""
        End Class

        ''' <summary>
        ''' The student's courses with vocational modules (the latest one only with
        ''' soCursoMaisRecente): the course's enrolments (classes and school years), each subject of
        ''' its enrolment lines with its modules and grades (ListarModulosENotasDoAlunoEDisciplina),
        ''' its classification the average of its module grades once every module has one (as
        ''' TurmaServiceNovoLayout averages them), the course average of those, and the final
        ''' project (PAF) of the student's vocational qualification.
        ''' </summary>
        Public Function ListarDisciplinasModulosEAvaliacaoDoAluno(pkAluno As Integer, soCursoMaisRecente As Boolean) As List(Of CursoComDetalhesDasAvaliacoesPorModulo)
            Dim res As New List(Of CursoComDetalhesDasAvaliacoesPorModulo)
            ' Only one row per (course, enrolment) pair is kept, so repeated rows from
            ' GetCursosDoAluno do not add the same class or modules twice.
            Dim matriculas = GetCursosDoAluno(pkAluno).GroupBy(Function(x) Tuple.Create(x.fkCurso, x.fkMatricula)).Select(Function(g) g.First()).ToList()

            ' Courses are ordered by their earliest school year, so the last entry of res is the
            ' course started most recently.
            For Each porCurso In matriculas.GroupBy(Function(x) x.fkCurso).OrderBy(Function(g) g.Min(Function(x) x.AnoLectivo))
                Dim primeiro = porCurso.First()
                ' Name and level come from the first row of the group. Years span min to max, so
                ' enrolments in 2019, 2020 and 2021 give 2019 to 2021.
                Dim curso As New CursoComDetalhesDasAvaliacoesPorModulo With {
                    .PK_Curso = porCurso.Key, .Curso = If(primeiro.NomeCurso, ""), .PK_NivelEnsino = primeiro.fkNivelEnsino,
                    .AnoLectivoInicio = porCurso.Min(Function(x) x.AnoLectivo), .AnoLectivoFim = porCurso.Max(Function(x) x.AnoLectivo)}
                ' Keying by discipline merges a subject across the course's enrolments, so modules
                ' from every year build up in one entry.
                Dim disciplinas As New Dictionary(Of Integer, DisciplinaComModulos)

                For Each m In porCurso.OrderBy(Function(x) x.AnoLectivo)
                    curso.Turmas.Add(New TurmaDoCurso With {.PK_Matricula = m.fkMatricula, .PK_Turma = m.fkTurma, .AnoLectivo = m.AnoLectivo})
                    ' This runs one query per enrolment. Only matrix rows of this course are read,
                    ' in the matrix's Ordem.
                    Dim linhas = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula", LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " Fk_SituacaoMatricula",
                                           MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina", Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso").
                        From(LinhaMatricula.Schema).
                        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                        InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                        Where(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(m.fkMatricula).
                        And(MatrizCurricular.Fk_CursoColumn).IsEqualTo(porCurso.Key).
                        OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName).
                        ExecuteDataSet().Tables(0)
                    For Each r As DataRow In linhas.Rows
                        ' A row with no discipline is filed under key 0.
                        Dim idDisciplina = r.Try("Fk_Disciplina", 0)
                        If Not disciplinas.ContainsKey(idDisciplina) Then
                            disciplinas(idDisciplina) = New DisciplinaComModulos With {.PK_Disciplina = idDisciplina, .Nome = r.Try("NomeExtenso", "")}
                        End If
                        Dim d = disciplinas(idDisciplina)
                        ' This is overwritten on each line, and enrolments are walked by ascending
                        ' year, so the latest one wins.
                        d.PK_SituacaoDisciplina = r.Try("Fk_SituacaoMatricula", 0)
                        For Each modulo In ListarModulosENotasDoAlunoEDisciplina(r.Try("Pk_LinhaMatricula", 0), False)
                            ' A module without a code is labelled by its vocational module number.
                            ' A missing grade or date becomes "", and a missing date is also
                            ' written as dd-MM-yyyy when present.
                            d.Modulos.Add(New ModuloAvaliado With {
                                .NumeroModulo = If(String.IsNullOrWhiteSpace(modulo.CodigoModulo), modulo.NumeroModuloVocacional.ToString(), modulo.CodigoModulo),
                                .Nota = If(modulo.Nota, ""),
                                .DataAvaliacao = If(modulo.DataNota.HasValue, modulo.DataNota.Value.ToString("dd-MM-yyyy"), "")})
                        Next
                    Next
                Next

                For Each d In disciplinas.Values
                    Dim notas = d.Modulos.Select(Function(x) x.Nota).ToList()
                    Dim valores As New List(Of Double)
                    For Each n In notas
                        Dim v As Double
                        ' Commas become dots before parsing with the invariant culture, so "14,5"
                        ' reads as 14.5. Empty or non-numeric grades fail and are not added.
                        If Double.TryParse(n.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, v) Then valores.Add(v)
                    Next
                    ' The average is computed only when every grade parsed. Grades "12", "14" and
                    ' "" give 2 values for 3 grades, so the classification stays 0.
                    If notas.Count > 0 AndAlso valores.Count = notas.Count Then d.Classificacao = Math.Round(Vocacional.VocacionalService.CalculaMediaDisciplina(valores, valores.Count), 1)
                    curso.Disciplinas.Add(d)
                Next
                ' Subjects with classification 0 are left out of the course average. For example,
                ' 14.0 and 16.5 give 15.25, which Math.Round turns into 15.2 by rounding half to
                ' even.
                Dim classificadas = curso.Disciplinas.Where(Function(x) x.Classificacao > 0).ToList()
                If classificadas.Count > 0 Then curso.MediaCurso = Math.Round(classificadas.Average(Function(x) x.Classificacao), 1)

                ' The PAF is looked up per student and course. Without a record, the three PAF
                ' members keep their defaults.
                Dim paf = ListarNotaEProjectoPAFVoc(pkAluno, porCurso.Key)
                If paf IsNot Nothing Then
                    curso.NotaPAF = paf.Nota
                    curso.NomePAF = If(paf.Projecto, "")
                    curso.DataConclusao = paf.Data
                End If
                res.Add(curso)
            Next
            ' The latest course is the one with the latest starting year, following the order set
            ' when grouping.
            If soCursoMaisRecente AndAlso res.Count > 1 Then Return {res.Last()}.ToList()
            Return res
        End Function

    End Class
End Namespace
