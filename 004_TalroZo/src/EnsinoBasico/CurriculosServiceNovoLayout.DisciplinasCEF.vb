' Part of the curriculum service that saves students' interim grades and reads course and subject
' data for classes and students. The grade save loads each curricular-addition record by key,
' copies the DTO values into it and writes all of them in one batch. The read methods run
' SubSonic-built SQL over the curricular offer, matrix, distribution, course and class tables. One
' method sorts a class's subjects into the components of ComponentCEF and adds up their hours per
' subject. The class-to-course lookup uses TurmaServiceNovoLayout to pick which course text to
' return.
Imports InovarDal.DALENSINOBASICO


Imports TalroZo.LogsService
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient

Namespace EnsinoBasico
    Partial Public Class CurriculosServiceNovoLayout
        ''' <summary>
        ''' Nothing is written while the loop runs: each record is loaded by PK_LinhaMatriculaNota
        ''' and added to one collection, and BatchSave stores them all together at the end.
        ''' </summary>
        Public Sub GravaNotasIntercalaresAdicaoCurricular(ByVal lAdicaoCurricular As List(Of DTOAlunosComNotas), user As String, ip As String)
            Dim log As New LogService(user, ip)
            Dim lstAdicaoCurricularAluno As New GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAlunoCollection

            For Each dto In lAdicaoCurricular
                Dim acurric = New AdicaoCurriculoAluno(dto.PK_LinhaMatriculaNota)
                ' The entity is handed to the log before any field is changed.
                log.SetLog("29DC8A97-8F1E-486B-B496-04EF2CBABD77", acurric)
                acurric.Nota1PIntercalar = dto.Nota1P
                acurric.Nota1PIntercalarDescricao = dto.Nota1PDescricao
                acurric.Nota1PIntercalarPositiva = dto.Nota1PPositiva
                acurric.Nota2PIntercalar = dto.Nota2P
                acurric.Nota2PIntercalarDescricao = dto.Nota2PDescricao
                acurric.Nota2PIntercalarPositiva = dto.Nota2PPositiva
                acurric.Nota3PIntercalar = dto.Nota3P
                acurric.Nota3PIntercalarDescricao = dto.Nota3PDescricao
                acurric.Nota3PIntercalarPositiva = dto.Nota3PPositiva
                acurric.Fk_Alinea1PeriodoIntercalar = dto.FK_Alinea1P
                acurric.Fk_Alinea2PeriodoIntercalar = dto.FK_Alinea2P
                acurric.Fk_Alinea3PeriodoIntercalar = dto.FK_Alinea3P

                acurric.Nota1PFantasia = dto.Nota1PFantasia
                acurric.Nota2PFantasia = dto.Nota2PFantasia
                acurric.Nota3PFantasia = dto.Nota3PFantasia

                lstAdicaoCurricularAluno.Add(acurric)
            Next

            ' With an empty input list the collection stays empty and the batch save has nothing
            ' to write.
            lstAdicaoCurricularAluno.BatchSave()
        End Sub


        ''' <summary>
        ''' Returns, per class key, a two-item list holding the course key and a course description,
        ''' both as text.
        ''' </summary>
        Public Function DaDadosCursosPelasTurmas(lPksTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of String))

            ' Every requested class starts as {"0","0"}, so a class with no curricular offer still
            ' appears in the result with zero values.
            Dim ret = lPksTurmas.ToDictionary(Function(k) k, Function(v) New String() {"0", "0"}.ToList())

            Using dtCursos = DB.Select($"DISTINCT { Curso.Columns.Pk_Curso} PK_Curso", $"{Curso.Columns.DecretoLei} DecretoLei", $"{Curso.Columns.Nome} Nome", $"{Curso.Columns.Fk_NivelEnsino} FK_NivelEnsino", $"{Turma.Columns.Pk_Turma} PK_Turma", $"{Turma.Columns.AnoLectivo} AnoLectivo").From(OfertaCurricular.Schema).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                    InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                    Where(Turma.Columns.Pk_Turma).
                    In(lPksTurmas).
                    ExecuteDataSet().Tables(0)

                Dim partialTurma As New TurmaServiceNovoLayout
                ' The result is indexed by class key and then by NivelEnsino; a class found by the
                ' query but absent from it makes the indexer below throw.
                Dim dicNiveisTurma = partialTurma.VerificaAnoTurmaPelasTurmas(lPksTurmas)

                For Each drCurso As DataRow In dtCursos.Rows
                    ' Despite its name, this variable holds the class key read from PK_Turma, and
                    ' that key selects the dictionary entry to fill.
                    Dim fk_Curso = drCurso.Try("PK_Turma", 0)

                    Dim descricao = drCurso.Try("Nome", "")
                    ' Classes flagged CEF keep the course Nome; every other class gets the course
                    ' DecretoLei as its description.
                    If Not dicNiveisTurma(fk_Curso).Item(NivelEnsino.CEF) Then descricao = drCurso.Try("DecretoLei", "")

                    ' If one class is linked to more than one course, each row overwrites the
                    ' entry, so the last row read wins.
                    ret(fk_Curso) = New String() {drCurso.Try("PK_Curso", 0), descricao}.ToList()
                Next

            End Using

            Return ret

        End Function


        ''' <summary>
        ''' Lists the subjects of a class with their CEF component and total hours, optionally also
        ''' taking the previous school year of the same course.
        ''' </summary>
        Public Function DaDisciplinasECategoriasDaTurmaCEF(pkTurma As Integer, pauta As Boolean, mostraDisciplinasAnoAnterior As Boolean) As List(Of DTODisciplinaECategoriaCEF)
            Dim curriculos As New CurriculosService()

            Dim pkCurso = curriculos.DaPKCursoPelaTurma(pkTurma)
            Dim fkAno As Integer = New GalmelioDal.DALENSINOBASICO.Turma(pkTurma).Fk_Ano

            Dim DistribuicaoCargaHoraria = $"{GalmelioDal.DALENSINOBASICO.DistribuicaoCurricular.CargaHorariaColumn.QualifiedName}"

            ' The base query keeps only matrix rows with a non-empty Categoria that have hours
            ' either in the curricular distribution or in a vocational module distribution; ISNULL
            ' makes a missing module count as zero.
            Dim sqlQuery = $"{DB.Select($"DISTINCT {Disciplina.Columns.Pk_Disciplina} Pk_Disciplina", $"{Disciplina.Columns.NomeReduzido} NomeReduzido", $"{Disciplina.Columns.NomeExtenso} NomeExtenso", $"{MatrizCurricular.Columns.Categoria} Categoria", $"{DistribuicaoCurricular.Fk_AnoColumn.QualifiedName} Fk_Ano", $"{DistribuicaoCargaHoraria} CargaHoraria", $"{MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar} Fk_GrupoOpcaoDisciplinar", $"{MatrizCurricular.OrdemColumn.QualifiedName} Ordem", $"{MatrizCurricular.Columns.Pk_MatrizCurricular} Pk_MatrizCurricular").
                From(Disciplina.Schema).
                InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
                InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                LeftOuterJoin(MatrizModuloVocacional.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                LeftOuterJoin(DistribuicaoModuloVocacional.Fk_MatrizModuloVocacionalColumn, MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn).
                BuildSqlStatement()} WHERE {MatrizCurricular.Columns.Categoria} <> '' AND ({DistribuicaoCargaHoraria} > 0 OR IsNULL({DistribuicaoModuloVocacional.CargaHorariaColumn.QualifiedName},0)>0)"

            ' For a grades sheet, only subjects flagged to appear on it are kept.
            If pauta Then
                sqlQuery &= $" AND {MatrizCurricular.Columns.MostraDisciplinaNaPauta} <> 0"
            End If

            ' The vocational module year must be NULL, which is what the left join yields when
            ' there is no module, or equal to the class's year.
            Dim queryEnd = $" AND {OfertaCurricular.Columns.Fk_Turma} = @pkTurma  AND {DistribuicaoCurricular.Fk_AnoColumn.QualifiedName} = @fkano { String.Format("AND ({0} IS NULL OR {0} = @fkano)", DistribuicaoModuloVocacional.Fk_AnoColumn.QualifiedName)}"

            Dim dt As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                                        sqlQuery & queryEnd,
                                                        MilaLia.Core.SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                                                        New SqlParameter() {MilaLia.Core.SQL.Parameter(Of Integer)("fkano", fkAno)})

            ' The second query filters on the course instead of this class and uses fkAno - 1. For
            ' a class in year 9, it therefore also brings the year 8 subjects from every offer of
            ' the same course.
            If mostraDisciplinasAnoAnterior Then
                queryEnd = $" AND {MatrizCurricular.Columns.Fk_Curso} = @pkcurso  AND {DistribuicaoCurricular.Fk_AnoColumn.QualifiedName} = @fkano "

                dt.Merge(MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                               sqlQuery & queryEnd,
                                               MilaLia.Core.SQL.Parameter(Of Integer)("pkcurso", pkCurso),
                                               New SqlParameter() {MilaLia.Core.SQL.Parameter(Of Integer)("fkano", fkAno - 1)}))
                ' The merged table has no primary key, so Merge appends the previous-year rows
                ' beside the current ones rather than matching them.
                dt.AcceptChanges()
            End If

            dt = dt.Sort("Ordem, Fk_Ano").ToTable


            ' adiciona o ECT e PAF
            dt.Rows.Add(-1, "E.C.T.", "Estágio em Contexto de Trabalho", ComponenteCEF.Pratica.GetDescription(), fkAno, 210, 0)
            ' Both fixed rows are added after sorting, so they end up last. They use negative keys
            ' so the grouping below keeps them apart from each other, and their values fill the
            ' first seven columns in query order. E.C.T. is given 210 hours.
            dt.Rows.Add(-2, "P.A.F.", "Prova de Avaliação Final", ComponenteCEF.Pratica.GetDescription(), fkAno, 0, 0)
            dt.AcceptChanges()


            Dim lstRet As New List(Of DTODisciplinaECategoriaCEF)

            Dim disciplinasAdd As New List(Of Integer)

            ' Components are processed in enum order, and rows are matched by comparing Categoria
            ' with each component's description, so a row whose category matches no description is
            ' dropped.
            For Each en As ComponenteCEF In [Enum].GetValues(GetType(ComponenteCEF))
                For Each dr As DataRow In dt.Select($"Categoria = '{en.GetDescription()}'")
                    Dim fk_disciplina = dr.Try("Pk_Disciplina", 0)

                    lstRet.Add(New DTODisciplinaECategoriaCEF(en, fk_disciplina, dr.Try("NomeReduzido"), dr.Try("Fk_Ano", 0), dr.Try("NomeExtenso"), dr.Try(Of Double)("CargaHoraria", 0), dr.Try("Fk_GrupoOpcaoDisciplinar", 0), dr.Try("Pk_MatrizCurricular", 0)))
                Next

            Next


            ' Hours are added up per subject across all its rows. A subject with 60 hours in year
            ' 8 and 90 in year 9 gets 150 on both entries.
            Dim sos = From s In lstRet Group By Pk_Disciplina = s.PK_Disciplina Into g = Group
            For Each agrupadas In sos
                Dim carga = agrupadas.g.Sum(Function(k) k.CargaHoraria)
                For Each reg In agrupadas.g
                    reg.CargaHoraria = carga
                Next
            Next

            ' Groups are flattened in the order in which each subject first appeared. Any subject
            ' whose total is 0, such as the P.A.F. row added with 0 hours, is left out.
            Return (From s In sos From t In s.g Where t.CargaHoraria > 0 Select t).ToList

        End Function


        ''' <summary>
        ''' Grouping on every selected column acts as DISTINCT, giving one row per enrolment,
        ''' subject, year, status and school year. Only lines with TransitaAno = 1 and a status
        ''' other than 5 are kept, and rows come ordered by the matrix Ordem.
        ''' </summary>
        Public Function DaListaDisciplinasFrequentadasPeloAlunoDoNivelEnsino(pkAluno As Integer, pkNivelEnsino As Integer) As List(Of DTODisciplinaDosAnosDoAluno)
            Return DB.Select(New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Turma.Fk_AnoColumn, "Fk_Ano", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "Fk_SituacaoMatricula", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(MatrizCurricular.OrdemColumn, SubSonic.AggregateFunction.GroupBy)
                      ).From(Matricula.Schema).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino).
                And(LinhaMatricula.Columns.TransitaAno).IsEqualTo(1).
                And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).
                OrderAsc(MatrizCurricular.Columns.Ordem).
                ExecuteDataSet().Tables(0).ToTypedList(Of DTODisciplinaDosAnosDoAluno)
        End Function

        ''' <summary>
        ''' Forwards to the four-argument overload with False as the last argument.
        ''' </summary>
        Public Function DaAnosLectivosDeCadaAnoDoPercursoDoNivel(pkAluno As Integer, pkNivelEnsino As Integer, soMatriculasTransitadas As Boolean) As DataTable
            Return DaAnosLectivosDeCadaAnoDoPercursoDoNivel(pkAluno, pkNivelEnsino, soMatriculasTransitadas, False)
        End Function

    End Class
End Namespace
