' Builds, for one descriptor and one month of a school year, a day-by-day list of monitoring
' records for each student enrolled in a class, and lists the descriptors that apply to given
' disciplines, school years and month. GetMonitorizacaoDescritor first resolves the class's
' students and their names, then loads that month's records for those students in a single query.
' It fills every day of the month, adding empty placeholders where no record exists.
' GetDescritores builds its joins with SubSonic, appends a textual WHERE clause, and reads the
' resulting rows by column name or alias.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web

Imports System.Data.SqlClient

Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs


Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace CadernetaDoAluno
Public Class MonitorizacaoDescritorMetasService

    ''' <summary>
    ''' Result order follows the keys of the name dictionary. The lookup into
    ''' dicAvaliacoesMonitorizacaoMetas cannot miss, because GetAvaliacoesMonitorizacaoMetas creates
    ''' an entry for every id it receives, including students with no records.
    ''' </summary>
    Public Function GetMonitorizacaoDescritor(idDescritor As Integer, mes As Integer, idTurma As Integer, anoLetivo As Integer) As List(Of DTODAlunosMonitorizacaoDescritorMetas)

        Dim dicAluno = GetDicAlunosTurma(idTurma)

        Dim dicAvaliacoesMonitorizacaoMetas = GetAvaliacoesMonitorizacaoMetas(dicAluno.Keys.ToList(), mes, idDescritor, anoLetivo)

        Dim lAlunos As New List(Of DTODAlunosMonitorizacaoDescritorMetas)

        Return (From idAluno In dicAluno.Keys
           Select New DTODAlunosMonitorizacaoDescritorMetas(idAluno, dicAluno(idAluno), dicAvaliacoesMonitorizacaoMetas(idAluno))).ToList()

    End Function

    Private Function GetAvaliacoesMonitorizacaoMetas(idsAluno As List(Of Integer), mes As Integer, idDescritor As Integer, anoLetivo As Integer) As Dictionary(Of Integer, List(Of DTOAvaliacaoMonitorizacaoMetas))
        Dim dicAvaliacoesMonitorizacaoMetas As New Dictionary(Of Integer, List(Of DTOAvaliacaoMonitorizacaoMetas))

        ' Months September to December fall in the calendar year anoLetivo, and the remaining
        ' months in the next one. For example, with anoLetivo N, mes 10 gives year N and mes 3
        ' gives year N+1.
        Dim _mesesDoAnoZero = New List(Of Integer) From {9, 10, 11, 12}

        Dim _ano = If(_mesesDoAnoZero.Contains(mes), anoLetivo, anoLetivo + 1)

        ' DaysInMonth accounts for leap years, so February can give 29. A mes outside 1 to 12
        ' throws here before any query runs.
        Dim _diasNoMes = DateTime.DaysInMonth(_ano, mes)

        Dim _dataInicio = New Date(_ano, mes, 1)
        Dim _dataFim = New Date(_ano, mes, _diasNoMes)

        ' All records for the month, the descriptor and every student are fetched in one round
        ' trip and then filtered in memory per student and day.
        Dim lMonitorizacaoMetas = DB.Select() _
                  .From(MonitorizacaoMeta.Schema) _
                  .Where(MonitorizacaoMeta.Columns.Dia).IsBetweenAnd(_dataInicio, _dataFim).And(MonitorizacaoMeta.Columns.Fk_DescritorMetas).IsEqualTo(idDescritor) _
                  .And(MonitorizacaoMeta.Columns.Fk_Aluno).In(idsAluno) _
                  .ExecuteAsCollection(Of MonitorizacaoMetaCollection)()

        ' Each student ends up with exactly _diasNoMes entries in day order, for example 30 for
        ' April. Callers can therefore index the list by day minus one.
        For Each _idAluno In idsAluno
            dicAvaliacoesMonitorizacaoMetas(_idAluno) = New List(Of DTOAvaliacaoMonitorizacaoMetas)

            For _d = 1 To _diasNoMes

                ' Matching on the day number alone is enough because the query already limits Dia
                ' to this single month.
                Dim l = lMonitorizacaoMetas.Where(Function(x) x.Dia.Day = _d AndAlso x.Fk_Aluno = _idAluno)

                ' When several records share a student and a day, only the first one returned is
                ' kept.
                If l.Count() > 0 Then
                    Dim primeiroAvaliacaoMonitorizacaoMetas = l.First()
                    dicAvaliacoesMonitorizacaoMetas(_idAluno).Add(New DTOAvaliacaoMonitorizacaoMetas(primeiroAvaliacaoMonitorizacaoMetas.Pk_MonitorizacaoMetas,
                                                                                                     primeiroAvaliacaoMonitorizacaoMetas.Fk_DescritorMetas,
                                                                                                     primeiroAvaliacaoMonitorizacaoMetas.Fk_Aluno,
                                                                                                     primeiroAvaliacaoMonitorizacaoMetas.Fk_AvaliacaoMetas,
                                                                                                     primeiroAvaliacaoMonitorizacaoMetas.Dia,
                                                                                                     primeiroAvaliacaoMonitorizacaoMetas.Observacoes))
                Else
                    ' The placeholder uses 0 for the record and evaluation ids and an empty
                    ' observation, dated on the missing day. This keeps the per-day sequence
                    ' complete.
                    dicAvaliacoesMonitorizacaoMetas(_idAluno).Add(New DTOAvaliacaoMonitorizacaoMetas(0, idDescritor, _idAluno, 0, New Date(_ano, mes, _d), ""))
                End If
            Next
        Next

        Return dicAvaliacoesMonitorizacaoMetas
    End Function

    Private Function GetDicAlunosTurma(idTurma As Integer) As Dictionary(Of Integer, String)
        ' Only enrollments in this class with situation 1 or 6 count. A student with two such
        ' enrollments yields a repeated id, but the IN lookup in GetNomesAlunos returns each
        ' student row once.
        Dim lMatriculasAlunos = DB.Select() _
        .From(Matricula.Schema) _
         .Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma) _
         .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6) _
         .ExecuteAsCollection(Of MatriculaCollection)()

        Dim idsAlunos As List(Of Integer)

        idsAlunos = (From x In lMatriculasAlunos
                     Select x.Fk_Aluno
                     ).ToList()

        Return GetNomesAlunos(idsAlunos)
    End Function

    Private Function GetNomesAlunos(lAlunos As List(Of Integer)) As Dictionary(Of Integer, String)

        Dim _lIdentAluno = DB.Select() _
                .From(GalmelioDal.DALIDENT.IdentAluno.Schema) _
                .Where(GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno) _
                .In(lAlunos) _
                .ExecuteAsCollection(Of GalmelioDal.DALIDENT.IdentAlunoCollection)()

        ' Students are keyed by Pk_IdentAluno. An enrolled id without a matching IdentAluno row is
        ' absent from the dictionary and therefore from every later result.
        Return _lIdentAluno.ToDictionary(Function(k) k.Pk_IdentAluno, Function(v) v.Nome)

    End Function

    Public Function GetDescritores(idsDisciplina As List(Of Integer), mes As Integer, anoLetivo As Integer, idsAnoEscolar As List(Of Integer)) As List(Of DTODominioObjetivosDescritorMetas)

        Dim aListDescritores As New List(Of DTODominioObjetivosDescritorMetas)

        ' The three Designacao columns are aliased so that DescricaoDominio, DescricaoObjetivo and
        ' DescricaoDescritor can be read separately. The filter is concatenated after
        ' BuildSqlStatement: year and month are bound as parameters, the id lists are inlined
        ' through UtilService.BuildIN, and only links with Ativo different from 0 are kept.
        Dim sqlBase As String = DB.Select(DominioMetum.DesignacaoColumn.QualifiedName & " DescricaoDominio", ObjectivoMetum.DesignacaoColumn.QualifiedName & " DescricaoObjetivo", DescritorMetum.DesignacaoColumn.QualifiedName & " DescricaoDescritor ",
                                       DescritorMetum.Columns.Pk_DescritorMeta, DominioMetum.Columns.Pk_DominioMeta, ObjectivoMetum.Columns.Pk_ObjectivoMeta, Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, Disciplina.Columns.Pk_Disciplina) _
                                        .From(DominioMetum.Schema) _
                                        .InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn) _
                                        .InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn) _
                                        .InnerJoin(DescritorMetaMe.Fk_DescritorMetaColumn, DescritorMetum.Pk_DescritorMetaColumn) _
                                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DominioMetum.Fk_DistribuicaoCurricularColumn) _
                                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                       .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                     .BuildSqlStatement() & " Where " & DominioMetum.Columns.AnoLectivo & " = @anoLetivo And " & DescritorMetaMe.Columns.Mes & " = @mes And " & DistribuicaoCurricular.Columns.Fk_Ano & " IN " & UtilService.BuildIN(idsAnoEscolar, "") & " And " & MatrizCurricular.Columns.Fk_Disciplina & " IN " & UtilService.BuildIN(idsDisciplina, "") & " And " & DescritorMetaMe.AtivoColumn.QualifiedName & " <> 0 "

        ' The statement runs on the Basico provider connection, supplying the two named parameters
        ' used in the WHERE text.
        Dim tbSql = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sqlBase,
                   SQL.Parameter(Of Integer)("anoLetivo", anoLetivo),
                     SQL.Parameter(Of Integer)("mes", mes))

        For Each _row As DataRow In tbSql.Rows

            ' Id columns default to 0 when missing or unreadable, while the text columns are read
            ' without a default.
            aListDescritores.Add(New DTODominioObjetivosDescritorMetas(
                DataRows.Try(_row, Disciplina.Columns.Pk_Disciplina, 0),
                DataRows.Try(_row, DescritorMetum.Columns.Pk_DescritorMeta, 0),
                DataRows.Try(_row, DominioMetum.Columns.Pk_DominioMeta, 0),
                DataRows.Try(_row, ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0),
                DataRows.Try(_row, Disciplina.Columns.NomeExtenso),
                DataRows.Try(_row, "DescricaoObjetivo"),
                DataRows.Try(_row, "DescricaoDominio"),
                DataRows.Try(_row, "DescricaoDescritor")))

        Next
        ' One entry is produced per joined row, so a descriptor reached through several matching
        ' rows appears more than once.
        Return aListDescritores
    End Function

End Class
End Namespace
