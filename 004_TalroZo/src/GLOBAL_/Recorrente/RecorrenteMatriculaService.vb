' Reads enrolment data for a school year from the Recorrente database and student identity data
' from the IDENT database, then combines them in memory. MatriculaAtiva and
' DaTodasAsMatriculasAtivas run the same query. It joins enrolment to enrolment line, shift
' offering, curricular offering and class, filters by school year and drops lines whose situation
' is in the given list. DaAlunosMaiores18Ano drives the main path. It takes all active enrolments
' and asks the identity database which of those students are 18 or will be within 30 days. It then
' looks up guardian types and year names and builds one display row per matching enrolment. Long
' key lists are sent to the database in batches as literal IN lists.
Imports System.Collections.Generic
Imports System.Linq
Imports MilaLia.Core
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Recorrente
Public Class RecorrenteMatriculaService

    ''' <summary>
    ''' Returns True when the student has at least one enrolment line, in a class of the given
    ''' school year, whose situation is not in sitMatricula. It selects the same columns as
    ''' DaTodasAsMatriculasAtivas but uses only the row count.
    ''' </summary>
    Public Shared Function MatriculaAtiva(anoLetivo As Integer, FkAluno As Integer, sitMatricula As IEnumerable(Of Integer)) As Boolean
        Dim dt As DataTable
        Dim sqlQuery As SubSonic.SqlQuery
        ' DISTINCT applies to the whole selected row, so several enrolment lines of one enrolment
        ' in the same class collapse into a single row.
        sqlQuery = InovarRecorrenteDAL.DAL.DB.Select(
            "Distinct " & InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno,
            InovarRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula,
            InovarRecorrenteDAL.DAL.Turma.Columns.Designacao,
            InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano,
            InovarRecorrenteDAL.DAL.OfertaCurricular.Columns.Fk_Turma,
            InovarRecorrenteDAL.DAL.Matricula.Columns.EncarregadoEducacao
        ).
         From(InovarRecorrenteDAL.DAL.Matricula.Schema).
         InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn, InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn).
         InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
         InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
         InnerJoin(InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn).
         Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
         And(InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(sitMatricula).
         And(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(FkAluno)


        dt = sqlQuery.ExecuteDataSet().Tables(0)
        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Lists every enrolment of the year that has at least one line outside the excluded
    ''' situations, as one DTO per distinct enrolment and class row. A student enrolled in two
    ''' classes therefore yields two entries.
    ''' </summary>
    Public Shared Function DaTodasAsMatriculasAtivas(anoLetivo As Integer, sitMatricula As IEnumerable(Of Integer)) As List(Of DALDTOs.DTOMatriculasAtivas)
        Dim dt As DataTable
        Dim sqlQuery As SubSonic.SqlQuery
        sqlQuery = InovarRecorrenteDAL.DAL.DB.Select(
            "Distinct " & InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno,
            InovarRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula,
            InovarRecorrenteDAL.DAL.Turma.Columns.Designacao,
            InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano,
            InovarRecorrenteDAL.DAL.OfertaCurricular.Columns.Fk_Turma,
            InovarRecorrenteDAL.DAL.Matricula.Columns.EncarregadoEducacao
        ).
         From(InovarRecorrenteDAL.DAL.Matricula.Schema).
         InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn, InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn).
         InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
         InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
         InnerJoin(InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn).
         Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
         And(InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(sitMatricula)

        dt = sqlQuery.ExecuteDataSet().Tables(0)

        Dim lst As New List(Of DALDTOs.DTOMatriculasAtivas)

        For Each row As DataRow In dt.Rows
            With row
                Dim r As New DALDTOs.DTOMatriculasAtivas
                ' Null or missing columns fall back to the default given to Try, which is empty
                ' text or 0. An enrolment without a guardian therefore gets FK_EncarregadoEducacao
                ' 0.
                r.Designacao = .Try(Of String)(InovarRecorrenteDAL.DAL.Turma.Columns.Designacao, "")
                r.Fk_Ano = .Try(Of Integer)(InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano, 0)
                r.Fk_Aluno = .Try(Of Integer)(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno, 0)
                r.FK_Turma = .Try(Of Integer)(InovarRecorrenteDAL.DAL.OfertaCurricular.Columns.Fk_Turma, 0)
                r.Pk_Matricula = .Try(Of Integer)(InovarRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula, 0)
                r.FK_EncarregadoEducacao = .Try(Of Integer)(InovarRecorrenteDAL.DAL.Matricula.Columns.EncarregadoEducacao, 0)
                r.AppOrigem = [Shared].AppItem.RECORRENTE
                lst.Add(r)
            End With
        Next

        Return lst
    End Function

    ''' <summary>
    ''' Loads the guardian record by its primary key and returns Email as Item1 and Telemovel, as
    ''' text, as Item2.
    ''' </summary>
    Public Shared Function DaEmailTelemovelEncarregadoEducacao(pkEncaEducacao As Integer) As Tuple(Of String, String)
        Dim encEdu = New InovarRecorrenteDAL.DAL.EncarregadoEducacao(pkEncaEducacao)

        Return Tuple.Create(Of String, String)(encEdu.Email, encEdu.Telemovel.ToString())
    End Function

    'devolve um Dictionary com PK Encarregado e Tipo de Encarregado
    Public Shared Function DaTipoEncEducacao(pksEncEdu As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim dt As New DataTable
        Dim sqlText As String
        Dim util = New UtilService()
        Dim dicTipoEncEducacao As New Dictionary(Of Integer, Integer)

        For Each pks As List(Of Integer) In util.GetSplittedList(Of Integer)(pksEncEdu, 2000)
            sqlText = InovarRecorrenteDAL.DAL.DB.Select(
                InovarRecorrenteDAL.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao,
                InovarRecorrenteDAL.DAL.EncarregadoEducacao.Columns.Tipo
                ).
                From(InovarRecorrenteDAL.DAL.EncarregadoEducacao.Schema).
            BuildSqlStatement()

            ' The WHERE clause is appended to the text SubSonic built, with the keys of the
            ' current batch written inline by BuildIN rather than passed as parameters. The
            ' batches come from GetSplittedList with a size of 2000.
            sqlText += " Where " & InovarRecorrenteDAL.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " in " & UtilService.BuildIN(pks, "")

            dt.Merge(SQL.Q([Shared].BdItem.RECORRENTE, sqlText, SQL.EmptyParam))

            ' dt is created outside the batch loop, so each merge adds to the rows of earlier
            ' batches and this loop reads those rows again. Writing through the indexer instead of
            ' Add keeps repeated keys from throwing, and the last value wins.
            For Each row As DataRow In dt.Rows
                With row
                    Dim pkEncEduca = .Try(Of Integer)(InovarRecorrenteDAL.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, 0)
                    Dim TipoEncEducacao = .Try(Of Integer)(InovarRecorrenteDAL.DAL.EncarregadoEducacao.Columns.Tipo, 0)
                    dicTipoEncEducacao(pkEncEduca) = TipoEncEducacao
                End With
            Next
        Next

        Return dicTipoEncEducacao
    End Function

    ''' <summary>
    ''' Builds the report of students enrolled in the school year who are 18 or turn 18 within 30
    ''' days, excluding enrolment lines in situations 2, 3, 10 and 11. Each row carries name,
    ''' process number, birth date, class, whether the guardian is of type 9, and a situation text.
    ''' </summary>
    Public Shared Function DaAlunosMaiores18Ano(ByVal anoLetivo As Integer) As List(Of DALDTOs.DTOAlunosAtivosCC)
        Dim util = New UtilService()
        Dim matriculasAtivas = DaTodasAsMatriculasAtivas(anoLetivo, New Integer() {2, 3, 10, 11})
        Dim pksAlunosAtivos = matriculasAtivas.Select(Function(x) x.Fk_Aluno).Distinct().ToList()
        Dim dias = 30
        ' The database filter keeps only students whose birth date is on or before today minus 18
        ' years plus 30 days.
        Dim dtADDEMSN18 = DaAlunos18AnosOuPrestesAFazer(pksAlunosAtivos, dias)

        Dim lstADDEMSN18 = New List(Of DALDTOs.DTOAlunosAtivosCC)
        ' When no student qualifies, an empty list is returned before guardian types or year names
        ' are queried.
        If dtADDEMSN18.Rows.Count = 0 Then
            Return lstADDEMSN18
        End If

        ' Narrows the key list to the students the identity query returned. The enrolments are
        ' then filtered to those students, so the guardian and year lookups cover only them.
        pksAlunosAtivos = CType(dtADDEMSN18.Distinct(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno), IEnumerable(Of Integer)).ToList()

        Dim dtoMatriculasAtivas = matriculasAtivas.Where(Function(x) pksAlunosAtivos.Contains(x.Fk_Aluno)).ToList
        Dim lstPksEncEduca = dtoMatriculasAtivas.Select(Function(x) x.FK_EncarregadoEducacao).Distinct().ToList()
        Dim dicTipoEncEducacao = DaTipoEncEducacao(lstPksEncEduca)

        ' dataBase fixes one moment for the age calculation, so every row is measured against the
        ' same instant.
        Dim dataBase = Now
        Dim dataCorte = Now.AddDays(dias)
        Dim pksAnosEscolares = dtoMatriculasAtivas.Select(Function(x) x.Fk_Ano).Distinct().ToList()
        Dim dicNomeAnoEscolar = util.DaListaNomeAnoEscolar(pksAnosEscolares)

        ' Produces one output row per matching enrolment, so a student enrolled in two classes
        ' appears twice.
        For Each row As DALDTOs.DTOMatriculasAtivas In dtoMatriculasAtivas
            With row
                Dim _row As DALDTOs.DTOMatriculasAtivas = row
                ' DataTable.Select with a filter expression finds the identity row. The key is an
                ' integer, so it is written unquoted.
                Dim matAlunoDtt As DataRow() = dtADDEMSN18.Select("Pk_IdentAluno = " & _row.Fk_Aluno)

                If matAlunoDtt.Length = 0 Then
                    Continue For
                End If

                Dim dataNascimento As DateTime
                ' A missing birth date becomes the year-1900 default. That value passes the cutoff
                ' below and gives an age well over 18.
                dataNascimento = matAlunoDtt(0).Try(Of DateTime)(InovarDal.DALIDENT.IdentAluno.Columns.Nascimento, New DateTime(1900, 1, 1))

                ' The same cutoff as the query, so a student turning 18 within dias days is kept
                ' even across a change of calendar year. The exact age is decided further down by
                ' CalculaIdade.
                If dataNascimento.Date > Now.AddYears(-18).AddDays(dias).Date Then
                    Continue For
                End If

                Dim dtoAlunos = New DALDTOs.DTOAlunosAtivosCC()

                dtoAlunos.Nome = matAlunoDtt(0).Try(Of String)("Nome", "")
                ' NumeroProcesso is read as an integer and stored as text, so a null becomes "0".
                dtoAlunos.Processo = matAlunoDtt(0).Try(Of Integer)("NumeroProcesso", 0).ToString()
                dtoAlunos.DataNascimento = matAlunoDtt(0).Try(Of DateTime)(InovarDal.DALIDENT.IdentAluno.Columns.Nascimento, New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded()

                ' Turma and FKAno stay unset when the year has no entry in dicNomeAnoEscolar.
                ' Otherwise the class text joins the abbreviated year name and the designation, so
                ' "10" and "A" give "10 - A".
                If dicNomeAnoEscolar.ContainsKey(_row.Fk_Ano) Then
                    Dim nome = dicNomeAnoEscolar(_row.Fk_Ano)

                    dtoAlunos.Turma = nome.NomeAbreviadoParaTurma & " - " & .Designacao
                    dtoAlunos.FKAno = _row.Fk_Ano
                End If

                '01/09/2017 - tenta ir buscar ao dicionario o tipo do enc de educacao
                If dicTipoEncEducacao.ContainsKey(_row.FK_EncarregadoEducacao) Then
                    'Pk 9 = Encarregado de Educação
                    dtoAlunos.EE = If(dicTipoEncEducacao(_row.FK_EncarregadoEducacao) = 9, "Sim", "Não")
                End If

                ' CalculaIdade measures the age against dataBase. An age of 18 or more marks the
                ' row as adult; otherwise the days to the 18th birthday are counted below.
                Dim idade = New UtilService().CalculaIdade(dataNascimento, dataBase)

                If idade >= 18 Then
                    dtoAlunos.Situacao = "Maior de idade"
                Else
                    ' Builds the 18th birthday so the days until it can be counted.
                    Dim dateAniversario As DateTime = New DateTime(1900, 1, 1).Date
                    ' A leap year plus 18 is never divisible by 4, so a 29 February birth has no
                    ' 29 February eighteen years later. The constructor throws and the catch falls
                    ' back to 28 February.
                    If dataNascimento.Month = 2 Then
                        If dataNascimento.Day = 29 Then
                            Try
                                dateAniversario = New DateTime(dataNascimento.Year + 18, dataNascimento.Month, dataNascimento.Day)
                            Catch ex As Exception
                                dateAniversario = New DateTime(dataNascimento.Year + 18, dataNascimento.Month, 28)
                            End Try
                        Else
                            dateAniversario = New DateTime(dataNascimento.Year + 18, dataNascimento.Month, dataNascimento.Day)
                        End If
                    Else
                        dateAniversario = New DateTime(dataNascimento.Year + 18, dataNascimento.Month, dataNascimento.Day)
                    End If
                    If dateAniversario.Year = 1900 Then
                        Continue For
                    End If
                    ' Counts whole days from today to the birthday, so turning 18 in 12 days gives
                    ' "Maior de idade em 12 dia(s)". A result of 0 or more than 30 leaves Situacao
                    ' unset, but the row is still added.
                    Dim diasMaioridade = DateDiff(DateInterval.Day, Now.Date, dateAniversario)
                    If diasMaioridade > 0 AndAlso diasMaioridade <= 30 Then
                        dtoAlunos.Situacao = "Maior de idade em {0} dia(s)".FormatWith(diasMaioridade)
                    End If
                End If

                lstADDEMSN18.Add(dtoAlunos)
            End With
        Next

        Return lstADDEMSN18
    End Function

    ''' <summary>
    ''' The cutoff is today minus 18 years plus dias. With dias 30, a student turning 18 in 25 days
    ''' was born 5 days before the cutoff and is returned, while one turning 18 in 40 days is not.
    ''' </summary>
    Private Shared Function DaAlunos18AnosOuPrestesAFazer(pksAlunos As List(Of Integer), dias As Integer) As DataTable
        Return DaAlunos18AnosOuPrestes(pksAlunos, Now.AddYears(-18).AddDays(dias))
    End Function

    ''' <summary>
    ''' The cutoff is 1 January of the year seventeen years before the current one. It keeps
    ''' students who reach 18 no later than 1 January of next year.
    ''' </summary>
    Private Shared Function DaAlunos18Anos(pksAlunos As List(Of Integer)) As DataTable
        Return DaAlunos18AnosOuPrestes(pksAlunos, New DateTime(Now.Year - 17, 1, 1))
    End Function

    ''' <summary>
    ''' Returns the identity rows (key, name, process number and birth date) of the given students
    ''' born on or before ano. The keys are queried in batches from GetSplittedList with a size of
    ''' 2000, and each batch is merged into one table.
    ''' </summary>
    Private Shared Function DaAlunos18AnosOuPrestes(pksAlunos As List(Of Integer), ano As DateTime) As DataTable
        Dim dt As New DataTable
        Dim util = New UtilService()
        Dim sqlText As String

        For Each pks As List(Of Integer) In util.GetSplittedList(Of Integer)(pksAlunos, 2000)
            sqlText = InovarDal.DALIDENT.DB.Select(
                InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno,
                InovarDal.DALIDENT.IdentAluno.Columns.Nome,
                InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso,
                InovarDal.DALIDENT.IdentAluno.Columns.Nascimento
                ).
                From(InovarDal.DALIDENT.IdentAluno.Schema).
            BuildSqlStatement()

            sqlText += " Where " & InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " IN " & UtilService.BuildIN(pks, "")
            ' The cutoff date goes in as a parameter in the text form produced by ToSqlDate, while
            ' the student keys are inlined by BuildIN.
            sqlText += " AND " & InovarDal.DALIDENT.IdentAluno.Columns.Nascimento & "<= @ano"

            dt.Merge(SQL.Q([Shared].BdItem.IDENT, sqlText, SQL.Parameter(Of String)("ano", ano.ToSqlDate)))
        Next

        Return dt
    End Function

End Class
End Namespace
