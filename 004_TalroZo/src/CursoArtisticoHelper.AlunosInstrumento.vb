' Lists the students of artistic-course subjects and instruments for a school year, and finds the
' grade scale for one enrollment line. DaAlunosInstrumentoListagem reads the JSON student lists
' stored per subject and teacher and turns them into enrollment-line ids through DaListaMatricula.
' It then runs two SQL queries over the same joins: one for those lines and one for every other
' matching line, so each line falls into exactly one part. Both results pass through TrataAlunos
' and are merged and sorted by name. DaAlunosInstrumentoMatriculaListagem works from the
' enrollment record itself, joined straight to its class and instrument, and maps the rows by
' hand. DaNotas gets the class and evaluation type from one line and asks the curriculum service
' for the matching grade list.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text
Imports ServiceStack
Partial Public Class CursoArtisticoHelper

    ''' <summary>
    ''' Returns the grade options for a subject in the class that an enrollment line belongs to;
    ''' when the line is not found, the empty list is returned unchanged.
    ''' </summary>
    Public Shared Function DaNotas(fkLinhaMatricula As Integer, fkDisciplina As Integer) As List(Of DTOTipoAvaliacao)
        Dim lst As New List(Of DTOTipoAvaliacao)
        ' Walks line → shift offer → curricular offer → class; because of the last join, column 0
        ' (the curricular offer's class key) and column 2 (the class primary key) hold the same
        ' class id.
        Dim dt As DataTable = DB.Select(OfertaCurricular.Columns.Fk_Turma, Turma.Columns.Fk_Escola, Turma.Columns.Pk_Turma).
        From(LinhaMatricula.Schema).
        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
        InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
        Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(fkLinhaMatricula).ExecuteDataSet().Tables(0)
        If dt.Rows.Count > 0 Then
            Dim helper = New EnsinoBasico.TurmaServiceNovoLayout()
            ' Only the first row is read, and the teaching level is derived from the class key in
            ' column 0.
            Dim nivelEnsino = helper.DaIDNivelEnsinoTurma(dt(0)(0))
            ' The period is fixed at 1, so the resulting list does not change with the term.
            Dim periodoTurma As Integer = 1

            Dim fkTurma As Integer = dt(0)(2)
            Dim tipoAvaliacao = (New EnsinoBasico.TurmaService()).DaTipoAvaliacaoDisciplinaTurma(fkTurma, fkDisciplina)
            lst = (New EnsinoBasico.CurriculosService()).DaListaNotasAvaliacao(periodoTurma, nivelEnsino, True, tipoAvaliacao, True)
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Lists enrolled students of subjects whose full name contains filtroDisciplinaNome in
    ''' anoLetivo; an empty filter becomes the pattern "%%" and matches every subject.
    ''' </summary>
    Public Shared Function DaAlunosInstrumentoListagem(anoLetivo As Integer, filtroDisciplinaNome As String) As List(Of DTOAlunosDisciplina)
        Dim lst As New List(Of DTOAlunosDisciplina)
        ' Alunos holds a JSON array of integers for each subject, teacher and year; rows whose
        ' value is exactly "[]" are excluded, so only non-empty assignments are read.
        Dim dt As DataTable = DB.Select(AlunosDisciplinaProfessor.Columns.Alunos, AlunosDisciplinaProfessor.Columns.Fk_Disciplina, AlunosDisciplinaProfessor.Columns.Fk_Professor).
        From(Disciplina.Schema).
        InnerJoin(AlunosDisciplinaProfessor.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
        Where(Disciplina.Columns.NomeExtenso).Like("%" & filtroDisciplinaNome & "%").
        And(AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anoLetivo).
        And(AlunosDisciplinaProfessor.Columns.Alunos).IsNotEqualTo("[]").ExecuteDataSet().Tables(0)
        ' Collects ids from all assignment rows; the same id may be added more than once, which
        ' only repeats it inside the IN and NOT IN lists.
        Dim aluns As New List(Of Integer)
        For Each row As DataRow In dt.Rows
            Dim aluns_ As New List(Of Integer)
            ' Parses the JSON, so "[4,7]" gives 4 and 7. DaListaMatricula maps these, together
            ' with the year, teacher and subject, to ids that are later matched against
            ' LinhaMatricula primary keys.
            aluns_.AddRange(row("Alunos").ToString().FromJson(Of List(Of Integer))())
            Dim fkProfessor = row.Try("fk_professor", 0)
            aluns.AddRange(DaListaMatricula(anoLetivo, fkProfessor, row.Try("fk_disciplina", 0), aluns_))
        Next

        ' The first query runs only when ids were found, so its IN filter is never built from an
        ' empty list.
        If aluns.Count > 0 Then
            ' Columns are aliased (PKAluno, NomeProfessor, Disciplina, AnoNaTurmaDaDisciplina,
            ' Turma) for TrataAlunos. DISTINCT covers every selected column, so a line whose shift
            ' offer has several teachers still yields one row per teacher.
            Dim selectAlunosDisciplina As String = DB.Select("distinct aluno." + DALIDENT.IdentAluno.Columns.NumeroProcesso, "aluno." + DALIDENT.IdentAluno.Columns.Nome, "aluno." + DALIDENT.IdentAluno.Columns.Pk_IdentAluno + " PKAluno", "prof." + DALIDENT.Professor.Columns.Nome + " NomeProfessor", Turma.Columns.Pk_Turma,
                                     Disciplina.Columns.Pk_Disciplina,
                                     Disciplina.NomeReduzidoColumn.QualifiedName + " Disciplina",
                                     "ano." + DALIDENT.NomeAnoEscolar.Columns.Designacao + " AnoNaTurmaDaDisciplina ",
                                     Turma.DesignacaoColumn.QualifiedName + " Turma", LinhaMatricula.Columns.Grau, OfertaProfessor.Columns.Fk_Professor, Matricula.Columns.Fk_TipoEnsino).
                                    From(Matricula.Schema).
                                    InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement

            ' OfertaProfessor and Prof are left-joined, so lines with no teacher still appear with
            ' null teacher columns. The student, teacher and school-year tables are reached by
            ' database.dbo.table names in the Ident database.
            selectAlunosDisciplina &= " left join " & OfertaProfessor.Fk_OfertaTurnoColumn.Table.TableName & " on " & OfertaProfessor.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName
            selectAlunosDisciplina &= " inner join " & DataBaseName.SubsonicProviderHelpers.Ident.ToString() & ".dbo." & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
            selectAlunosDisciplina &= DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & Matricula.Fk_AlunoColumn.QualifiedName
            selectAlunosDisciplina &= " left join " & DataBaseName.SubsonicProviderHelpers.Ident.ToString() & ".dbo." & DALIDENT.Professor.Pk_ProfessorColumn.Table.TableName & "  as Prof ON "
            selectAlunosDisciplina &= DALIDENT.Professor.Pk_ProfessorColumn.ColumnName & " = " & OfertaProfessor.Fk_ProfessorColumn.QualifiedName
            selectAlunosDisciplina &= " inner join " & DataBaseName.SubsonicProviderHelpers.Ident.ToString() & ".dbo." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as ano ON "
            selectAlunosDisciplina &= "Ano." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & Turma.Fk_AnoColumn.QualifiedName
            ' Only lines with situation 1 and TransitaAno 0 are listed, the same filter the second
            ' query applies.
            selectAlunosDisciplina &= " where " & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & "=1"

            selectAlunosDisciplina &= " and " & LinhaMatricula.TransitaAnoColumn.QualifiedName & "=0"
            selectAlunosDisciplina &= " and " & Turma.Columns.AnoLectivo & " = @anoLetivo"
            selectAlunosDisciplina &= " and " & Disciplina.Columns.NomeExtenso & " like @filtroDisciplinaNome "
            ' Restricts the query to the assignment ids; with ids 10 and 12, only those two lines
            ' can appear here.
            selectAlunosDisciplina &= " and " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(aluns, "")
            ' The year is bound as @anoLetivo, and the LIKE pattern is passed in the extra
            ' parameter array with the same % wrapping as the first lookup.
            Dim dtAlunosDisciplina As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, selectAlunosDisciplina, SQL.Parameter("anoLetivo", anoLetivo),
                                                        New SqlClient.SqlParameter() {SQL.Parameter("filtroDisciplinaNome", "%" & filtroDisciplinaNome & "%")})
            lst.AddRange(TrataAlunos(dtAlunosDisciplina))
        End If

        ' Repeats the select and joins of the first query in order to return the remaining
        ' matching lines.
        Dim selectAlunosDisciplina_Restantes As String = DB.Select("distinct aluno." + DALIDENT.IdentAluno.Columns.NumeroProcesso, "aluno." + DALIDENT.IdentAluno.Columns.Nome, "aluno." + DALIDENT.IdentAluno.Columns.Pk_IdentAluno + " PKAluno", "prof." + DALIDENT.Professor.Columns.Nome + " NomeProfessor", Turma.Columns.Pk_Turma,
                                     Disciplina.Columns.Pk_Disciplina,
                                     Disciplina.NomeReduzidoColumn.QualifiedName + " Disciplina",
                                     "ano." + DALIDENT.NomeAnoEscolar.Columns.Designacao + " AnoNaTurmaDaDisciplina ",
                                     Turma.DesignacaoColumn.QualifiedName + " Turma", LinhaMatricula.Columns.Grau, OfertaProfessor.Columns.Fk_Professor, Matricula.Columns.Fk_TipoEnsino).
                                    From(Matricula.Schema).
                                    InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement

        selectAlunosDisciplina_Restantes &= " left join " & OfertaProfessor.Fk_OfertaTurnoColumn.Table.TableName & " on " & OfertaProfessor.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName
        selectAlunosDisciplina_Restantes &= " inner join " & DataBaseName.SubsonicProviderHelpers.Ident.ToString() & ".dbo." & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
        selectAlunosDisciplina_Restantes &= DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & Matricula.Fk_AlunoColumn.QualifiedName
        selectAlunosDisciplina_Restantes &= " left join " & DataBaseName.SubsonicProviderHelpers.Ident.ToString() & ".dbo." & DALIDENT.Professor.Pk_ProfessorColumn.Table.TableName & "  as Prof ON "
        selectAlunosDisciplina_Restantes &= DALIDENT.Professor.Pk_ProfessorColumn.ColumnName & " = " & OfertaProfessor.Fk_ProfessorColumn.QualifiedName
        selectAlunosDisciplina_Restantes &= " inner join " & DataBaseName.SubsonicProviderHelpers.Ident.ToString() & ".dbo." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as ano ON "
        selectAlunosDisciplina_Restantes &= "Ano." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & Turma.Fk_AnoColumn.QualifiedName
        selectAlunosDisciplina_Restantes &= " where " & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & "=1"

        selectAlunosDisciplina_Restantes &= " and " & LinhaMatricula.TransitaAnoColumn.QualifiedName & "=0"
        ' The year is written into the SQL text as a number here, so the anoLetivo parameter
        ' passed below is not referenced by this statement.
        selectAlunosDisciplina_Restantes &= " and " & Turma.Columns.AnoLectivo & " = " & anoLetivo
        selectAlunosDisciplina_Restantes &= " and " & Disciplina.Columns.NomeExtenso & " like @filtroDisciplinaNome "
        ' NOT IN complements the first query: with ids 10 and 12, this part returns every other
        ' matching line. With no ids the filter is omitted, and all matching lines come from this
        ' query alone.
        If aluns.Count > 0 Then selectAlunosDisciplina_Restantes &= " and " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " NOT IN " & GLOBAL_.UtilService.BuildIN(aluns, "")

        Dim dtAlunosDisciplina2 As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, selectAlunosDisciplina_Restantes, SQL.Parameter("anoLetivo", anoLetivo),
                                                     New SqlClient.SqlParameter() {SQL.Parameter("filtroDisciplinaNome", "%" & filtroDisciplinaNome & "%")})
        lst.AddRange(TrataAlunos(dtAlunosDisciplina2))
        ' The merged results are ordered by student name only, so rows from the two parts
        ' interleave.
        lst = lst.OrderBy(Function(x) x.NOME).ToList()


        Return lst
    End Function

    ''' <summary>
    ''' Lists the students enrolled in anoLetivo with their instrument, taken from the enrollment
    ''' record rather than from subject lines. The inner joins drop enrollments that lack an
    ''' instrument, a class, or matching Ident rows.
    ''' </summary>
    Public Shared Function DaAlunosInstrumentoMatriculaListagem(anoLetivo As Integer) As List(Of DTOAlunosDisciplina)

        Dim lst As New List(Of DTOAlunosDisciplina)

        Dim selectAlunosDisciplina As String = DB.Select("distinct aluno." + DALIDENT.IdentAluno.Columns.NumeroProcesso, "aluno." + DALIDENT.IdentAluno.Columns.Nome, "aluno." + DALIDENT.IdentAluno.Columns.Pk_IdentAluno + " PKAluno",
                                             Turma.Columns.Pk_Turma,
                                             "ano." + DALIDENT.NomeAnoEscolar.Columns.Designacao + " AnoNaTurmaDaDisciplina ",
                                             Turma.DesignacaoColumn.QualifiedName + " Turma", Instrumento.Columns.Descricao, Instrumento.Columns.Pk_Instrumentos, Matricula.Columns.Fk_TipoEnsino).
        From(Matricula.Schema).
        InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
        InnerJoin(Instrumento.Pk_InstrumentosColumn, Matricula.Fk_InstrumentoColumn).BuildSqlStatement

        selectAlunosDisciplina &= " inner join " & DataBaseName.SubsonicProviderHelpers.Ident.ToString() & ".dbo." & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
        selectAlunosDisciplina &= DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & Matricula.Fk_AlunoColumn.QualifiedName
        selectAlunosDisciplina &= " inner join " & DataBaseName.SubsonicProviderHelpers.Ident.ToString() & ".dbo." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as ano ON "
        selectAlunosDisciplina &= "Ano." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & Turma.Fk_AnoColumn.QualifiedName

        selectAlunosDisciplina &= " where " & Turma.Columns.AnoLectivo & " = @anoLetivo"

        Dim dtAlunosDisciplina As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, selectAlunosDisciplina, SQL.Parameter("anoLetivo", anoLetivo))
        If dtAlunosDisciplina.Rows.Count > 0 Then
            For Each row As DataRow In dtAlunosDisciplina.Rows
                Dim item As New DTOAlunosDisciplina
                ' Each field is read through row.Try, with 0 or an empty string as the second
                ' argument.
                item.AnoNaTurmaDaDisciplina = row.Try("AnoNaTurmaDaDisciplina", "")
                item.NumeroProcesso = row.Try("NumeroProcesso", 0)
                item.NOME = row.Try("NOME", "")
                item.PKAluno = row.Try("PKAluno", 0)
                ' The instrument id and description are stored in the DTO's subject fields, so
                ' callers see instruments where subjects would be.
                item.PK_Disciplina = row.Try("Pk_Instrumentos", 0)
                item.Disciplina = row.Try("Descricao", "")
                item.PK_Turma = row.Try("pk_turma", 0)
                ' The class label is daAnoGrau's result for the class and school year, then a
                ' space, then the class designation. It must come after PK_Turma and
                ' AnoNaTurmaDaDisciplina are set, because it reads both.
                item.Turma = daAnoGrau(item.PK_Turma, item.AnoNaTurmaDaDisciplina) + " " + row.Try("Turma", "")
                Dim fkTpEnsino = row.Try("Fk_TipoEnsino", 0)
                Dim tpEnsino = ""
                ' Codes 0 to 3 map to fixed labels; any other value leaves regime as the empty
                ' string.
                Select Case fkTpEnsino
                    Case 0
                        tpEnsino = "N/A"
                    Case 1
                        tpEnsino = "Articulado"
                    Case 2
                        tpEnsino = "Supletivo"
                    Case 3
                        tpEnsino = "Livre"
                End Select
                item.regime = tpEnsino
                lst.Add(item)
            Next

        End If


        Return lst
    End Function

End Class
