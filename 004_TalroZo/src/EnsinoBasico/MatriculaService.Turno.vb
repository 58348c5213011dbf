Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Partial Class MatriculaService
    ''' <summary>
    ''' The students enrolled in a subject of a class in one shift (OfertaTurno.Numero), with the
    ''' situation of the enrolment and of the subject line (LinhaMatricula) and their dates.
    ''' </summary>
    Public Function ListarAlunosMatriculadosNaDisciplina(pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTurma As Integer, turno As Integer) As IEnumerable(Of MatriculaDTO.MatriculaNaDisciplina)
        Dim items As New List(Of MatriculaDTO.MatriculaNaDisciplina)
        ' The join filters are appended as raw text after BuildSqlStatement, with all four values
        ' passed as named parameters. The inner joins drop enrolments without a subject line in
        ' that class, subject, option group and shift, and a student with several matching lines
        ' yields one row per line.
        Using dt As DataTable = SQL.Q(BdItem.Inovar,
                         DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " PK_Matricula",
                                   InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " FK_Aluno",
                                   InovarDal.DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & " Ordem",
                                   LinhaMatricula.Columns.Pk_LinhaMatricula & " PK_LinhaMatricula",
                                   InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " FK_SituacaoMatricula",
                                   InovarDal.DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoMatricula",
                                   LinhaMatricula.Columns.Fk_SituacaoMatricula & " FK_SituacaoDisciplina",
                                   LinhaMatricula.Columns.DataSituacao & " DataSituacaoDisciplina",
                                   InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " FK_Nivel",
                                   InovarDal.DALENSINOBASICO.Matricula.Columns.Cei & " CEI") _
                             .From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
                             .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                             .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                             .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                             .BuildSqlStatement & " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina AND " &
                             MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar AND " & OfertaTurno.NumeroColumn.QualifiedName & " = @turno ",
                         SQL.Parameter("pkTurma", pkTurma),
                         SQL.Parameter("pkDisciplina", pkDisciplina),
                         SQL.Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar),
                         SQL.Parameter("turno", turno))
            ' Students are looked up once for all distinct keys in the result instead of once per
            ' row.
            Dim dAluno As Dictionary(Of Integer, IdentAluno) = New UtilService().DaIdentAlunos(dt.Distinct("FK_Aluno"))
            ' A single lookup serves both the enrolment situation and the subject-line situation,
            ' built from the union of both key sets.
            Dim dSituacao As Dictionary(Of Integer, SituacaoMatricula) = New UtilService().HashSituacao(dt.Distinct("FK_SituacaoMatricula").Union(dt.Distinct("FK_SituacaoDisciplina")))
            For Each dr As DataRow In dt.Rows
                ' The student dictionary is indexed directly, so each FK_Aluno in the rows must be
                ' among the students DaIdentAlunos returned. A null key reads as 0.
                Dim aluno As IdentAluno = dAluno(dr.Try("FK_Aluno", 0))
                ' A situation key that is missing or unknown falls back to a new
                ' SituacaoMatricula, so the DTO gets that empty object's key and abbreviation.
                Dim situacao As SituacaoMatricula = dSituacao.Try(dr.Try("FK_SituacaoMatricula", 0), New SituacaoMatricula)
                Dim situacaoDisciplina As SituacaoMatricula = dSituacao.Try(dr.Try("FK_SituacaoDisciplina", 0), New SituacaoMatricula)
                ' Subject, option group and class are copied from the arguments rather than read
                ' from the row, and FK_Aluno comes from the student record. Missing dates become
                ' Date.MinValue, and a missing CEI flag becomes False.
                items.Add(New MatriculaDTO.MatriculaNaDisciplina() With {
                          .PK_Matricula = dr.Try("PK_Matricula", 0),
                          .Aluno = aluno.Nome,
                          .FK_Aluno = aluno.Pk_IdentAluno,
                          .Ordem = dr.Try("Ordem", 0),
                          .Processo = aluno.NumeroProcesso,
                          .FK_Disciplina = pkDisciplina,
                          .FK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar,
                          .FK_Turma = pkTurma,
                          .FK_LinhaMatricula = dr.Try("PK_LinhaMatricula", 0),
                          .FK_SituacaoMatricula = situacao.Pk_SituacaoMatricula,
                          .SituacaoMatricula = situacao.Abreviatura,
                          .DataSituacaoMatricula = dr.Try("DataSituacaoMatricula", Date.MinValue),
                          .FK_SituacaoDisciplina = situacaoDisciplina.Pk_SituacaoMatricula,
                          .SituacaoDisciplina = situacaoDisciplina.Abreviatura,
                          .DataSituacaoDisciplina = dr.Try("DataSituacaoDisciplina", Date.MinValue),
                          .IsCEI = dr.Try("Cei", False),
                          .FK_Nivel = dr.Try("FK_Nivel", 0)
                          })
            Next
        End Using
        ' The list is filled inside the Using block but holds only copied values, so it stays
        ' valid after the table is disposed. It is empty when no row matches.
        Return items
    End Function
End Class
End Namespace
