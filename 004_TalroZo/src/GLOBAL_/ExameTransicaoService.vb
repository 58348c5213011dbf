' Reads, creates and updates transition exams and the students enrolled in them, and lists
' students who could sit one. Queries start from SubSonic's fluent Select, then append joins to
' tables in the Ident database as raw text and run through SQL.Q with named parameters. The flat
' rows are folded into DTOExameTransicao objects holding DTOExameTransicaoAlunos. Writes go the
' other way: the exam row is saved before its students so its key can be copied onto each of them.
' An update that posts a passing grade calls lancaLinhaMatricula, which closes the old enrolment
' line and adds the discipline at the next grade.
Imports System.Data.SqlClient
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    Public Class ExameTransicaoService

        ''' <summary>
        ''' Zero for the integers, and "01-01-1900" or an empty string for the dates, mean "no
        ''' filter"; every other value adds one AND clause. Returns one DTO per exam, each carrying
        ''' its students, or an empty list when nothing matches.
        ''' </summary>
        Public Shared Function DaListaExamesTransicao(varAnoLetivo As Integer, Optional varPkDisciplina As Integer = 0,
                                                      Optional varGrau As Integer = 0, Optional varDataInicio As String = "01-01-1900",
                                                      Optional varDataFim As String = "01-01-1900", Optional fkExame As Integer = 0) As List(Of DALDTOs.DTOExameTransicao)
            Dim lExame As New List(Of DALDTOs.DTOExameTransicao)

            Dim strSQL As String = GalmelioDal.DALENSINOBASICO.DB.Select(
                GalmelioDal.DALENSINOBASICO.ExameTransicao.Columns.Pk_ExameTransicao, GalmelioDal.DALENSINOBASICO.ExameTransicao.Columns.Grau,
                       GalmelioDal.DALENSINOBASICO.ExameTransicao.Columns.Hora, GalmelioDal.DALENSINOBASICO.ExameTransicao.Columns.Fk_Disciplina,
                       GalmelioDal.DALENSINOBASICO.ExameTransicao.Columns.Dia, GalmelioDal.DALENSINOBASICO.ExameTransicao.Columns.Sala,
                       GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso, GalmelioDal.DALENSINOBASICO.ExameTransicao.Columns.AnoLetivo,
                       "aluno." & GalmelioDal.DALIDENT.IdentAluno.Columns.NumeroProcesso, "aluno." & GalmelioDal.DALIDENT.IdentAluno.Columns.Nome,
                                     GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_Aluno, GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Columns.Pk_ExameTransicaoAlunos,
                                     GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Columns.Nota, GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_LinhaMatricula, GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_Matricula, GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Columns.NLancada).
            From(GalmelioDal.DALENSINOBASICO.ExameTransicao.Schema).
            InnerJoin(GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Fk_ExameTransicaoColumn,
                      GalmelioDal.DALENSINOBASICO.ExameTransicao.Pk_ExameTransicaoColumn).
            InnerJoin(GalmelioDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn,
                      GalmelioDal.DALENSINOBASICO.ExameTransicao.Fk_DisciplinaColumn).BuildSqlStatement()
            ' The student table lives in another database, so this join is added as text with a
            ' three-part name. The alias Aluno is what the "aluno." prefixes in the selected
            ' columns refer to.
            strSQL &= " inner join " & GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident.ToString & ".dbo." & GalmelioDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
            strSQL &= GalmelioDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Fk_AlunoColumn.QualifiedName

            ' The school year is the only filter that is always applied.
            strSQL &= " where " & GalmelioDal.DALENSINOBASICO.ExameTransicao.AnoLetivoColumn.QualifiedName & " = @varAnoLetivo"

            If varPkDisciplina > 0 Then strSQL &= " AND " & GalmelioDal.DALENSINOBASICO.ExameTransicao.Fk_DisciplinaColumn.QualifiedName & " = @varPkDisciplina"
            If varGrau > 0 Then strSQL &= " AND " & GalmelioDal.DALENSINOBASICO.ExameTransicao.GrauColumn.QualifiedName & " = @varGrau"
            ' Both date bounds are inclusive and compare against the exam day.
            If varDataInicio <> "" And varDataInicio <> "01-01-1900" Then strSQL &= " AND " & GalmelioDal.DALENSINOBASICO.ExameTransicao.DiaColumn.QualifiedName & ">= @varDataInicio"
            If varDataFim <> "" And varDataFim <> "01-01-1900" Then strSQL &= " AND " & GalmelioDal.DALENSINOBASICO.ExameTransicao.DiaColumn.QualifiedName & "<= @varDataFim"
            If fkExame > 0 Then strSQL &= " AND " & GalmelioDal.DALENSINOBASICO.ExameTransicao.Pk_ExameTransicaoColumn.QualifiedName & " = @fkExame"
            ' The grouping loop below depends on this order: all rows of one exam must be
            ' adjacent, otherwise the same exam would appear as several DTOs.
            strSQL &= " ORDER BY " & GalmelioDal.DALENSINOBASICO.ExameTransicao.Pk_ExameTransicaoColumn.QualifiedName

            ' Every parameter is always passed, even when its filter was left out of the SQL. An
            ' empty date string is sent as the "01-01-1900" default; any other must parse in the
            ' current culture.
            Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, strSQL, SQL.Parameter("varAnoLetivo", varAnoLetivo),
                                        SQL.Parameter("varPkDisciplina", varPkDisciplina), SQL.Parameter("varGrau", varGrau),
                                        SQL.Parameter("varDataInicio", CType(If(varDataInicio = "", "01-01-1900", varDataInicio), Date).Date),
                                        SQL.Parameter("varDataFim", CType(If(varDataFim = "", "01-01-1900", varDataFim), Date).Date), SQL.Parameter("fkExame", fkExame))

            ' With no rows the list stays empty; no placeholder exam is added.
            If dt.Rows.Count > 0 Then

                ' lastId starts at 0 and exame starts with key 0, so the first row always opens a
                ' new exam and the placeholder is never added to the list.
                Dim lastId As Integer = 0
                Dim exame As New DALDTOs.DTOExameTransicao
                For Each dr As DataRow In dt.Rows
                    ' A change of exam key closes the current exam and starts a new one; the same
                    ' key only adds another student. For example, rows with keys 5, 5 and 7 give
                    ' two DTOs, the first with two students and the second with one.
                    If lastId <> dr.Try("Pk_ExameTransicao", 0) Then
                        If exame.PK_ExameTransicao > 0 Then lExame.Add(exame)
                        exame.TryDispose
                        exame = New DALDTOs.DTOExameTransicao
                        lastId = dr.Try("Pk_ExameTransicao", 0)
                        exame.PK_ExameTransicao = lastId
                        exame.hora = dr.Try("hora", "00:00")
                        ' Unlike the other fields, dia is cast directly, so a null day throws
                        ' here. It is stored as a short date string in the current culture, and
                        ' the save methods parse it back with CDate in that same culture.
                        exame.dia = CType(dr("dia"), Date).ToShortDateString()
                        exame.sala = dr.Try("sala", "")
                        exame.disciplina = dr.Try("NomeExtenso", "")
                        exame.fk_disciplina = dr.Try("FK_Disciplina", 0)
                        exame.anoLetivo = dr.Try("anoLetivo", 0)
                        exame.grau = dr.Try("grau", 0)
                        Dim examAluno As New DALDTOs.DTOExameTransicaoAlunos
                        examAluno.FK_Aluno = dr.Try("FK_Aluno", 0)
                        examAluno.PK_ExameTransicaoAlunos = dr.Try("PK_ExameTransicaoAlunos", 0)
                        examAluno.FK_ExameTransicao = lastId
                        examAluno.NomeAluno = dr.Try("Nome", "")
                        examAluno.Processo = dr.Try("NumeroProcesso", 0)
                        examAluno.Nota = dr.Try("Nota", 0)
                        examAluno.FK_LinhaMatricula = dr.Try("fk_linhamatricula", 0)
                        examAluno.FK_Matricula = dr.Try("fk_matricula", 0)
                        ' A missing or null flag is read as True, meaning the grade still counts
                        ' as not posted when AtualizaExameTransicao runs.
                        examAluno.nLancada = dr.Try("nLancada", True)
                        exame.AddExameAluno(examAluno)

                    Else
                        ' This repeats the student mapping of the branch above, so a new student
                        ' field must be read in both places.
                        Dim examAluno As New DALDTOs.DTOExameTransicaoAlunos
                        examAluno.FK_Aluno = dr.Try("FK_Aluno", 0)
                        examAluno.PK_ExameTransicaoAlunos = dr.Try("PK_ExameTransicaoAlunos", 0)
                        examAluno.FK_ExameTransicao = lastId
                        examAluno.NomeAluno = dr.Try("Nome", "")
                        examAluno.Processo = dr.Try("NumeroProcesso", 0)
                        examAluno.Nota = dr.Try("Nota", 0)
                        examAluno.FK_LinhaMatricula = dr.Try("fk_linhamatricula", 0)
                        examAluno.FK_Matricula = dr.Try("fk_matricula", 0)
                        examAluno.nLancada = dr.Try("nLancada", True)
                        exame.AddExameAluno(examAluno)
                    End If
                Next
                ' The loop only adds an exam when the key changes, so the last exam is added here.
                ' The enclosing check on the row count guarantees that it is a real exam.
                lExame.Add(exame)
            End If

            Return lExame
        End Function

        ''' <summary>
        ''' Inserts a new exam and then one student row per DTO student; Nota and NLancada are not
        ''' set here. Nothing is written when the list is empty. Each Save is a separate call, so an
        ''' exception inside the loop leaves the exam and the students already saved in place.
        ''' </summary>
        Public Shared Sub GravaExameTransicao(dtoExame As DALDTOs.DTOExameTransicao, user As String, ip As String)

            ' The string built from user and ip is passed to every Save in this method.
            Dim BD As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
            If dtoExame.lExameAluno.Count = 0 Then Return
            Dim exame As New GalmelioDal.DALENSINOBASICO.ExameTransicao
            exame.AnoLetivo = dtoExame.anoLetivo
            exame.Dia = CDate(dtoExame.dia)
            exame.Hora = dtoExame.hora
            exame.Fk_Disciplina = dtoExame.fk_disciplina
            exame.Sala = dtoExame.sala
            exame.Grau = dtoExame.grau
            ' The exam must be saved first, because the loop copies its key into every student
            ' row.
            exame.Save(BD)

            For Each alunoExame As DALDTOs.DTOExameTransicaoAlunos In dtoExame.lExameAluno
                Dim aluno As New GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno
                aluno.Fk_Aluno = alunoExame.FK_Aluno
                aluno.Fk_ExameTransicao = exame.Pk_ExameTransicao
                aluno.Fk_LinhaMatricula = alunoExame.FK_LinhaMatricula
                aluno.Fk_Matricula = alunoExame.FK_Matricula
                aluno.Save(BD)
            Next
        End Sub

        ''' <summary>
        ''' Loads the exam by its key and changes only its day, hour and room; discipline, grade and
        ''' year stay as stored. Each student row is loaded by its own key, gets the new grade, and
        ''' is marked as posted (NLancada = False).
        ''' </summary>
        Public Shared Sub AtualizaExameTransicao(dtoExame As DALDTOs.DTOExameTransicao, user As String, ip As String)

            Dim BD As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
            If dtoExame.lExameAluno.Count = 0 Then Return
            Dim exame As New GalmelioDal.DALENSINOBASICO.ExameTransicao(dtoExame.PK_ExameTransicao)
            exame.Dia = CDate(dtoExame.dia)
            exame.Hora = dtoExame.hora
            exame.Sala = dtoExame.sala
            exame.Save(BD)

            For Each alunoExame As DALDTOs.DTOExameTransicaoAlunos In dtoExame.lExameAluno
                Dim examAluno As New GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno(alunoExame.PK_ExameTransicaoAlunos)
                examAluno.Nota = alunoExame.Nota
                examAluno.NLancada = False
                examAluno.Save(BD)
                ' The flag tested is the DTO's value, read earlier by DaListaExamesTransicao. A
                ' student is therefore promoted only while the stored flag was still True, and the
                ' row has just been set to False, so data read later will not promote the student
                ' again. The next grade comes from the stored exam: grade 2 gives 3.
                If alunoExame.Positiva And alunoExame.nLancada Then
                    lancaLinhaMatricula(alunoExame.FK_LinhaMatricula, user, ip, exame.Grau + 1, alunoExame.FK_Matricula, exame.Fk_Disciplina)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Deletes by key without calling PodeApagarExame; unlike the Shared members, this needs an
        ''' instance.
        ''' </summary>
        Public Sub ApagaExame(pkExameTransicao As Integer)
            GalmelioDal.DALENSINOBASICO.ExameTransicao.Delete(pkExameTransicao)
        End Sub

        ''' <summary>
        ''' Returns False as soon as any student of the exam has a grade above zero. An exam with no
        ''' students, or with only zero grades, can be deleted.
        ''' </summary>
        Public Function PodeApagarExame(pkExameTransicao As Integer) As Boolean
            Dim listExameAluno As New GalmelioDal.DALENSINOBASICO.ExameTransicaoAlunoCollection
            listExameAluno.Where(GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_ExameTransicao, pkExameTransicao).Load()
            If listExameAluno.Count > 0 Then
                For Each exameAluno As GalmelioDal.DALENSINOBASICO.ExameTransicaoAluno In listExameAluno
                    If exameAluno.Nota > 0 Then Return False
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' Marks the student's previous enrolment line as having moved on a year, then adds the
        ''' discipline to the same class and enrolment at nGrau. The class is read from the
        ''' Matricula record. The third argument passed to AdicionarDisciplinaBasico is always 0.
        ''' </summary>
        Private Shared Sub lancaLinhaMatricula(fkLinhaMatriculaAntiga As Integer, user As String, ip As String, nGrau As Integer,
                                               fkMatricula As Integer, fkDisciplina As Integer)
            Dim fk_turma As Integer = New GalmelioDal.DALENSINOBASICO.Matricula(fkMatricula).Fk_Turma
            Dim bd As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
            Dim linhaMatricula As New GalmelioDal.DALENSINOBASICO.LinhaMatricula(fkLinhaMatriculaAntiga)
            linhaMatricula.TransitaAno = True
            linhaMatricula.Save(bd)
            Dim mServiceNew As New EnsinoArtistico.MatriculaArtisticoServiceNew
            mServiceNew.AdicionarDisciplinaBasico(fk_turma, fkDisciplina, 0, fkMatricula, nGrau, user, ip)
        End Sub

        ''' <summary>
        ''' Returns a single DTO with no exam data, only candidate students for the given
        ''' discipline, grade and year. Each candidate is an enrolment line not yet marked
        ''' TransitaAno. Exam key and FK_ExameTransicao stay 0, so the result can be filled in and
        ''' passed to GravaExameTransicao.
        ''' </summary>
        Public Shared Function DaListaAlunoEmAtraso(varPkDisciplina As Integer, varGrau As Integer, anoLetivo As Integer) As DALDTOs.DTOExameTransicao

            ' Distinct removes repeated rows that the joins produce for the same student, line and
            ' enrolment.
            Dim strSQL As String = GalmelioDal.DALENSINOBASICO.DB.Select("Distinct " & GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                          "aluno." & GalmelioDal.DALIDENT.IdentAluno.Columns.NumeroProcesso, "aluno." & GalmelioDal.DALIDENT.IdentAluno.Columns.Nome,
                              GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula,
                              GalmelioDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula).
           From(GalmelioDal.DALENSINOBASICO.Matricula.Schema).
           InnerJoin(GalmelioDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, GalmelioDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn).
           InnerJoin(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, GalmelioDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
           InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
           InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
           InnerJoin(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement

            strSQL &= " inner join " & GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident.ToString & ".dbo." & GalmelioDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
            strSQL &= GalmelioDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & GalmelioDal.DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName

            ' A second cross-database join brings in the school-year name through the class's year
            ' key, aliased ano.
            strSQL &= " inner join " & GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident.ToString & ".dbo." & GalmelioDal.DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as ano ON "
            strSQL &= "Ano." & GalmelioDal.DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & GalmelioDal.DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName

            strSQL &= " Where " & GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLetivo"
            strSQL &= " AND " & GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & " = 0 "
            strSQL &= " AND " & GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @varPkDisciplina"
            strSQL &= " AND " & GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Grau & " = @varGrau"
            ' Keeps only lines whose grade lags behind the class year. For example, designation
            ' "7" gives 7 - 4 = 3, so a line at grade 2 is included and one at grade 3 is not. A
            ' designation that is not numeric makes the cast fail in SQL Server.
            strSQL &= " AND cast(Ano." & GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Designacao & " as int) -4 > " & GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Grau

            Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, strSQL,
                                        SQL.Parameter("anoLetivo", anoLetivo),
                                        SQL.Parameter("varPkDisciplina", varPkDisciplina), SQL.Parameter("varGrau", varGrau))

            ' An empty DTO is returned even when no row matches, so callers never receive Nothing.
            Dim exame As New DALDTOs.DTOExameTransicao

            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    Dim examAluno As New DALDTOs.DTOExameTransicaoAlunos
                    ' The line and enrolment keys are kept so that the exam save can link each
                    ' student, and a later update can promote the same line.
                    examAluno.FK_LinhaMatricula = dr.Try("pk_linhaMatricula", 0)
                    examAluno.FK_Aluno = dr.Try("fk_aluno", 0)
                    examAluno.Processo = dr.Try("numeroProcesso", 0)
                    examAluno.FK_ExameTransicao = 0
                    examAluno.NomeAluno = dr.Try("nome", "")
                    examAluno.FK_Matricula = dr.Try("pk_matricula", 0)
                    exame.AddExameAluno(examAluno)
                Next
            End If

            Return exame
        End Function

    End Class
End Namespace
