' Handles transition exams for arts-course subjects: listing students still behind in a subject,
' reading back scheduled exams with their students, creating and updating exams, promoting
' students who pass, and building the subject picker. Student, room and school-year data come from
' the Ident database, either through cross-database joins or through separate queries matched in
' memory. Exam rows read back by DaListaExamesTransicao are the DTOs that AtualizaExameTransicao
' expects, since it reloads records by the keys they carry. When a graded student is promoted, the
' old enrolment line is flagged TransitaAno, which removes it from DaListaAlunoEmAtraso's results.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.Cursos
Imports TalroZo.EnsinoBasico

Partial Public Class CursoArtisticoHelper

    ''' <summary>
    ''' Returns one exam DTO holding a student entry for each enrolment line in the given subject,
    ''' grade and school year that has not moved on. If nothing matches, the DTO has no students,
    ''' and GravaExameTransicao then saves nothing for it.
    ''' </summary>
    Public Shared Function DaListaAlunoEmAtraso(ByVal varPkDisciplina As Integer, ByVal varGrau As Integer, ByVal anoLetivo As Integer) As DALDTOs.DTOExameTransicao

        ' Distinct collapses the duplicate rows the joins from enrolment to turma, line, offer and
        ' curricular matrix can produce.
        Dim strSql As String = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno, "aluno." & DALIDENT.IdentAluno.Columns.NumeroProcesso, "aluno." & DALIDENT.IdentAluno.Columns.Nome, DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, DALENSINOBASICO.Matricula.Columns.Pk_Matricula).From(DALENSINOBASICO.Matricula.Schema).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement
        ' IdentAluno and NomeAnoEscolar live in the Ident database, so they are joined by a
        ' "<db>.dbo.<table>" prefix that the query builder cannot emit.
        strSql &= " inner join " & SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident.ToString & ".dbo." & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
        strSql &= DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName
        strSql &= " inner join " & SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident.ToString & ".dbo." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as ano ON "
        strSql &= "Ano." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName

        strSql &= " Where " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLetivo"
        strSql &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & " = 0 "
        strSql &= " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @varPkDisciplina"
        strSql &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Grau & " = @varGrau"
        ' Keeps a line only when its grade is below the school-year designation minus 4. For
        ' example, designation "7" gives 3, so grades 1 and 2 pass and grade 3 does not. The cast
        ' fails if a designation is not numeric.
        strSql &= " AND cast(Ano." & DALIDENT.NomeAnoEscolar.Columns.Designacao & " as int) -4 > " & DALENSINOBASICO.LinhaMatricula.Columns.Grau


        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter("anoLetivo", anoLetivo), SQL.Parameter("varPkDisciplina", varPkDisciplina), SQL.Parameter("varGrau", varGrau))

        Dim dtoExame As New DALDTOs.DTOExameTransicao
        If dt.Rows.Count > 0 Then

            For Each row As DataRow In dt.Rows
                Dim lista As New DALDTOs.DTOExameTransicaoAlunos
                lista.FK_LinhaMatricula = DataRows.Try(row, "pk_linhaMatricula", 0)
                lista.FK_Aluno = DataRows.Try(row, "fk_aluno", 0)
                lista.Processo = DataRows.Try(row, "numeroProcesso", 0)
                ' The exam key stays 0 here; GravaExameTransicao sets the real key on each student
                ' row once the exam itself is saved.
                lista.FK_ExameTransicao = 0
                lista.NomeAluno = DataRows.Try(Of String)(row, "nome", "")
                lista.FK_Matricula = DataRows.Try(row, "pk_matricula", 0)
                dtoExame.AddExameAluno(lista)
            Next
        End If

        Return dtoExame
    End Function


    ''' <summary>
    ''' Every filter is optional: 0, or an empty or "01-01-1900" date, leaves that filter out, while
    ''' the school year always applies. Returns one DTO per exam, each carrying its students.
    ''' </summary>
    Public Shared Function DaListaExamesTransicao(ByVal varAnoLetivo As Integer, ByVal Optional varPkDisciplina As Integer = 0, ByVal Optional varGrau As Integer = 0, ByVal Optional varDataInicio As String = "01-01-1900", ByVal Optional varDataFim As String = "01-01-1900", ByVal Optional fkExame As Integer = 0) As List(Of DALDTOs.DTOExameTransicao)

        Dim LISTA As New List(Of DALDTOs.DTOExameTransicao)

        ' The inner join to ExameTransicaoAluno yields one row per student per exam, so an exam
        ' with no students is not returned at all.
        Dim strSql As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.ExameTransicao.Columns.Pk_ExameTransicao, DALENSINOBASICO.ExameTransicao.Columns.Grau, DALENSINOBASICO.ExameTransicao.Columns.Hora, DALENSINOBASICO.ExameTransicao.Columns.Fk_Disciplina, DALENSINOBASICO.ExameTransicao.Columns.Dia, DALENSINOBASICO.ExameTransicao.Columns.Sala, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, DALENSINOBASICO.ExameTransicao.Columns.AnoLetivo, DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_Aluno, DALENSINOBASICO.ExameTransicaoAluno.Columns.Pk_ExameTransicaoAlunos, DALENSINOBASICO.ExameTransicaoAluno.Columns.Nota, DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_LinhaMatricula, DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_Matricula, DALENSINOBASICO.ExameTransicaoAluno.Columns.NLancada).From(DALENSINOBASICO.ExameTransicao.Schema).InnerJoin(DALENSINOBASICO.ExameTransicaoAluno.Fk_ExameTransicaoColumn, DALENSINOBASICO.ExameTransicao.Pk_ExameTransicaoColumn).InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.ExameTransicao.Fk_DisciplinaColumn).BuildSqlStatement
        strSql &= " where " & DALENSINOBASICO.ExameTransicao.AnoLetivoColumn.QualifiedName & " = @varAnoLetivo"
        If varPkDisciplina > 0 Then strSql &= " AND " & DALENSINOBASICO.ExameTransicao.Fk_DisciplinaColumn.QualifiedName & " = @varPkDisciplina"
        If varGrau > 0 Then strSql &= " AND " & DALENSINOBASICO.ExameTransicao.GrauColumn.QualifiedName & " = @varGrau"
        If varDataInicio <> "" And varDataInicio <> "01-01-1900" Then strSql &= " AND " & DALENSINOBASICO.ExameTransicao.DiaColumn.QualifiedName & ">= @varDataInicio"
        If varDataFim <> "" And varDataFim <> "01-01-1900" Then strSql &= " AND " & DALENSINOBASICO.ExameTransicao.DiaColumn.QualifiedName & "<= @varDataFim"
        If fkExame > 0 Then strSql &= " AND " & DALENSINOBASICO.ExameTransicao.Pk_ExameTransicaoColumn.QualifiedName & " = @fkExame"
        ' Ordering by exam key is required because the loop below starts a new DTO whenever the
        ' key changes. Without it, rows from one exam could be split across several DTOs.
        strSql &= " ORDER BY " & DALENSINOBASICO.ExameTransicao.Pk_ExameTransicaoColumn.QualifiedName

        ' Every parameter is sent even when its filter was skipped. An empty date string is
        ' sent as the "01-01-1900" default; any other must be a date CDate can read.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter("varAnoLetivo", varAnoLetivo), SQL.Parameter("varPkDisciplina", varPkDisciplina), SQL.Parameter("varGrau", varGrau), SQL.Parameter("varDataInicio", CDate(If(varDataInicio = "", "01-01-1900", varDataInicio)).Date), SQL.Parameter("varDataFim", CDate(If(varDataFim = "", "01-01-1900", varDataFim)).Date), SQL.Parameter("fkExame", fkExame))

        ' PEGA Todos PK de IdentAluno
        Dim L_pkIdentAluno As New List(Of Integer)
        ' Distinct student keys and room values are gathered so that each can be fetched from the
        ' Ident database in one IN query instead of once per row.
        Dim L_salas As New List(Of String)
        For Each row As DataRow In dt.Rows
            If Not L_pkIdentAluno.Contains(DataRows.Try(row, DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_Aluno, 0)) Then
                L_pkIdentAluno.Add(DataRows.Try(row, DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_Aluno, 0))
            End If
            If Not L_salas.Contains(DataRows.Try(Of String)(row, DALENSINOBASICO.ExameTransicao.Columns.Sala, "")) Then
                L_salas.Add(DataRows.Try(Of String)(row, DALENSINOBASICO.ExameTransicao.Columns.Sala, ""))
            End If
        Next

        Dim sqlAluno As String = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.NumeroProcesso, DALIDENT.IdentAluno.Columns.Nome, DALIDENT.IdentAluno.Columns.Pk_IdentAluno).From(DALIDENT.IdentAluno.Schema).BuildSqlStatement
        sqlAluno &= " Where " & DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " IN " & GLOBAL_.UtilService.BuildIN(L_pkIdentAluno, "")

        ' Results are matched back to the exam rows in memory using DataTable.Select.
        Dim DTParaAluno As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, sqlAluno, SQL.EmptyParam)

        Dim SqlSala As String = DALIDENT.DB.Select(DALIDENT.Sala.Columns.Pk_Sala, DALIDENT.Sala.Columns.Abreviatura).From(DALIDENT.Sala.Schema).BuildSqlStatement
        SqlSala &= " Where " & DALIDENT.Sala.Columns.Pk_Sala & " IN " & GLOBAL_.UtilService.BuildIN(L_salas)

        Dim DTParaSala As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, SqlSala, SQL.EmptyParam)
        If dt.Rows.Count > 0 Then

            Dim linha As Integer = 0
            Dim dtoExame As New DALDTOs.DTOExameTransicao
            For Each row As DataRow In dt.Rows

                Dim pkAluno As Integer = 0
                Dim nomeAluno As String = ""
                Dim salaDescricao As String = ""
                Dim pkSala As Integer = 0

                ' Missing matches leave the defaults: 0 and an empty name for the student, and an
                ' empty text and 0 for the room.
                Dim linhasAluno() As DataRow = DTParaAluno.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno & "=" & DataRows.Try(row, "FK_Aluno", 0).ToString)
                Dim linhasSala() As DataRow = DTParaSala.Select(DALIDENT.Sala.Columns.Pk_Sala & "=" & DataRows.Try(row, "Sala", 0).ToString)

                If linhasAluno.Length > 0 Then
                    ' pkAluno receives the student's process number, not the IdentAluno key. It is
                    ' stored in Processo further down.
                    pkAluno = DataRows.Try(linhasAluno(0), "NumeroProcesso", 0)
                    nomeAluno = DataRows.Try(Of String)(linhasAluno(0), "Nome", "")
                End If

                If linhasSala.Length > 0 Then
                    salaDescricao = DataRows.Try(Of String)(linhasSala(0), DALIDENT.Sala.Columns.Abreviatura, "")
                    pkSala = DataRows.Try(linhasSala(0), DALIDENT.Sala.Columns.Pk_Sala, 0)
                End If


                ' Grouping trace for rows with exam keys 5, 5, 8. The first row differs from linha
                ' 0, so a DTO for 5 is opened. The second row takes the Else branch and adds a
                ' student. The third row adds DTO 5 to LISTA and opens DTO 8, which is added after
                ' the loop.
                If Not linha = DataRows.Try(row, "Pk_ExameTransicao", 0) Then
                    ' On the first row the DTO is still blank with key 0, so it is not added to
                    ' the list.
                    If dtoExame.PK_ExameTransicao > 0 Then
                        LISTA.Add(dtoExame)
                    End If

                    dtoExame.TryDispose()
                    dtoExame = New DALDTOs.DTOExameTransicao
                    linha = DataRows.Try(row, "Pk_ExameTransicao", 0)

                    dtoExame.PK_ExameTransicao = linha
                    dtoExame.hora = DataRows.Try(Of String)(row, "hora", "00:00")
                    dtoExame.dia = CDate(row.Item("dia")).ToShortDateString
                    ' Exam-level fields, including the room, come from the first row of each exam.
                    ' The later rows for that exam only add students.
                    dtoExame.sala = salaDescricao
                    dtoExame.disciplina = DataRows.Try(Of String)(row, "NomeExtenso", "")
                    dtoExame.fk_disciplina = DataRows.Try(row, "FK_Disciplina", 0)
                    dtoExame.anoLetivo = DataRows.Try(row, "anoLetivo", 0)
                    dtoExame.grau = DataRows.Try(row, "grau", 0)
                    dtoExame.pkSala = pkSala
                    Dim dtoAluno As New DALDTOs.DTOExameTransicaoAlunos
                    dtoAluno.FK_Aluno = DataRows.Try(row, "FK_Aluno", 0)
                    dtoAluno.PK_ExameTransicaoAlunos = DataRows.Try(row, "PK_ExameTransicaoAlunos", 0)
                    dtoAluno.FK_ExameTransicao = linha
                    dtoAluno.NomeAluno = nomeAluno
                    dtoAluno.Processo = pkAluno
                    dtoAluno.Nota = DataRows.Try(row, "Nota", 0)
                    dtoAluno.FK_LinhaMatricula = DataRows.Try(row, "fk_linhamatricula", 0)
                    dtoAluno.FK_Matricula = DataRows.Try(row, "fk_matricula", 0)
                    ' nLancada defaults to True when the column is null. AtualizaExameTransicao
                    ' promotes a passing student only while this flag is True.
                    dtoAluno.nLancada = DataRows.Try(Of Boolean)(row, "nLancada", True)
                    dtoExame.AddExameAluno(dtoAluno)

                Else

                    Dim dtoAluno As New DALDTOs.DTOExameTransicaoAlunos
                    dtoAluno.FK_Aluno = DataRows.Try(row, "FK_Aluno", 0)
                    dtoAluno.PK_ExameTransicaoAlunos = DataRows.Try(row, "PK_ExameTransicaoAlunos", 0)
                    dtoAluno.FK_ExameTransicao = linha
                    dtoAluno.NomeAluno = nomeAluno
                    dtoAluno.Processo = pkAluno
                    dtoAluno.Nota = DataRows.Try(row, "Nota", 0)
                    dtoAluno.FK_LinhaMatricula = DataRows.Try(row, "fk_linhamatricula", 0)
                    dtoAluno.FK_Matricula = DataRows.Try(row, "fk_matricula", 0)
                    dtoAluno.nLancada = DataRows.Try(Of Boolean)(row, "nLancada", True)
                    dtoExame.AddExameAluno(dtoAluno)
                End If

            Next
            ' Adds the last open group, which the change-of-key check inside the loop never
            ' reaches.
            LISTA.Add(dtoExame)
        End If

        Return LISTA
    End Function

    ''' <summary>
    ''' Creates a new exam and one ExameTransicaoAluno row per student in the DTO. A DTO with no
    ''' students saves nothing.
    ''' </summary>
    Public Shared Sub GravaExameTransicao(ByVal dtoExame As DALDTOs.DTOExameTransicao, ByVal user As String, ByVal ip As String)

        Dim userTransaction As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, Enumerados.Modulos.EnsinoBasico)
        If dtoExame.lExameAluno.Count = 0 Then Exit Sub

        Dim daExame As New DALENSINOBASICO.ExameTransicao
        daExame.AnoLetivo = dtoExame.anoLetivo
        ' dia is text, so it must be a date that CDate can parse. The listing method fills it with
        ' ToShortDateString, so values read back from it parse.
        daExame.Dia = CDate(dtoExame.dia)
        daExame.Hora = dtoExame.hora
        daExame.Fk_Disciplina = dtoExame.fk_disciplina
        daExame.Sala = dtoExame.sala
        daExame.Grau = dtoExame.grau
        ' The exam must be saved first, because each student row takes its foreign key from
        ' daExame.Pk_ExameTransicao.
        daExame.Save(userTransaction)


        For Each dtoAlunos As DALDTOs.DTOExameTransicaoAlunos In dtoExame.lExameAluno
            Dim aluno As New DALENSINOBASICO.ExameTransicaoAluno
            aluno.Fk_Aluno = dtoAlunos.FK_Aluno
            aluno.Fk_ExameTransicao = daExame.Pk_ExameTransicao
            aluno.Fk_LinhaMatricula = dtoAlunos.FK_LinhaMatricula
            aluno.Fk_Matricula = dtoAlunos.FK_Matricula
            aluno.Save(userTransaction)
        Next
    End Sub

    ''' <summary>
    ''' Updates only the day, hour and room of an existing exam, then the grade of each student.
    ''' Grau and the subject keep their stored values and drive any promotion.
    ''' </summary>
    Public Shared Sub AtualizaExameTransicao(ByVal dtoExame As DALDTOs.DTOExameTransicao, ByVal user As String, ByVal ip As String)
        Dim userTransaction As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, Enumerados.Modulos.EnsinoBasico)

        If dtoExame.lExameAluno.Count = 0 Then Exit Sub

        Dim daExame As New DALENSINOBASICO.ExameTransicao(dtoExame.PK_ExameTransicao)
        daExame.Dia = CDate(dtoExame.dia)
        daExame.Hora = dtoExame.hora
        ' Sala receives the room key as text, which is the form the listing method looks up
        ' against Pk_Sala.
        daExame.Sala = dtoExame.pkSala.ToString
        daExame.Save(userTransaction)

        For Each dtoAlunos As DALDTOs.DTOExameTransicaoAlunos In dtoExame.lExameAluno

            ' Loads the existing row by PK_ExameTransicaoAlunos, so each student DTO must carry
            ' the key that the listing method read.
            Dim aluno As New DALENSINOBASICO.ExameTransicaoAluno(dtoAlunos.PK_ExameTransicaoAlunos)
            aluno.Nota = dtoAlunos.Nota
            ' The stored flag is cleared before the promotion check, which still reads the DTO's
            ' copy. After a reload, the listing returns False for this student, so a later update
            ' does not promote the same student again.
            aluno.NLancada = False
            aluno.Save(userTransaction)

            ' A passing student gets a new line one grade up. For example, an exam of grade 2 adds
            ' a line at grade 3.
            If dtoAlunos.Positiva And dtoAlunos.nLancada Then lancaLinhaMatricula(dtoAlunos.FK_LinhaMatricula, user, ip, daExame.Grau + 1, dtoAlunos.FK_Matricula, daExame.Fk_Disciplina)
        Next

    End Sub
    ''' <summary>
    ''' Closes the old enrolment line by setting TransitaAno, which also removes it from
    ''' DaListaAlunoEmAtraso. It then adds the subject again to the same enrolment and turma at the
    ''' new grade.
    ''' </summary>
    Private Shared Sub lancaLinhaMatricula(ByVal fkLinhaMatriculaAntiga As Integer, user As String, ip As String, ByVal nGrau As Integer, ByVal fkMatricula As Integer, ByVal fkDisciplina As Integer)
        Dim fkTurma As Integer = (New DALENSINOBASICO.Matricula(fkMatricula)).Fk_Turma
        Dim userTransaction As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, Enumerados.Modulos.EnsinoBasico)
        Dim dalLinhaMatriculaAntiga As New DALENSINOBASICO.LinhaMatricula(fkLinhaMatriculaAntiga)
        dalLinhaMatriculaAntiga.TransitaAno = True
        dalLinhaMatriculaAntiga.Save(userTransaction)
        Dim service As New EnsinoArtistico.MatriculaArtisticoServiceNew
        service.AdicionarDisciplinaBasico(fkTurma, fkDisciplina, 0, fkMatricula, nGrau, user, ip)
    End Sub
    ''' <summary>
    ''' Builds the subject picker: a 0 placeholder, two fixed entries, then the artistic subjects of
    ''' the six listed courses, with no key repeated, rebuilt in order of name.
    ''' </summary>
    Public Function DaListaDisciplinasArtisticas() As Dictionary(Of Integer, String)
        Dim disciplinas As New Dictionary(Of Integer, String)
        disciplinas.Add(0, "<Disciplina>")
        disciplinas.Add(56, "Instrumento")
        disciplinas.Add(971, "Classes de Conjunto")
        Dim lBasicoCantoGregoriano2Ciclo As List(Of Cursos.Curso.Disciplina) = New Cursos.CursoBasicoDeCantoGregoriano2CicloArticuladoSupletivo().DisciplinasArtistico
        Dim lBasicoCantoGregoriano3Ciclo As List(Of Cursos.Curso.Disciplina) = New Cursos.CursoBasicoDeCantoGregoriano3CicloArticuladoSupletivo().DisciplinasArtistico
        Dim lBasico2Ciclo As List(Of Cursos.Curso.Disciplina) = New Cursos.CursoBasicoDeMusica2CicloArticuladoSupletivo().DisciplinasArtistico
        Dim lBasico3Ciclo As List(Of Cursos.Curso.Disciplina) = New Cursos.CursoBasicoDeMusica3CicloArticuladoSupletivo().DisciplinasArtistico
        Dim lSecundarioCantoGregoriano As List(Of Cursos.Curso.Disciplina) = New Cursos.CursoSecundarioCantoGregorianoArticuladoSupletivo().DisciplinasArtistico
        Dim lSecundario As List(Of Cursos.Curso.Disciplina) = New Cursos.CursoSecundarioCantoArticuladoSupletivo().DisciplinasArtistico

        retornaDisciplinas(lBasicoCantoGregoriano2Ciclo, disciplinas)
        retornaDisciplinas(lBasicoCantoGregoriano3Ciclo, disciplinas)
        retornaDisciplinas(lBasico2Ciclo, disciplinas)
        retornaDisciplinas(lBasico3Ciclo, disciplinas)
        retornaDisciplinas(lSecundarioCantoGregoriano, disciplinas)
        retornaDisciplinas(lSecundario, disciplinas)

        Return (From pair In disciplinas Order By pair.Value).ToDictionary(Function(p) p.Key, Function(p) p.Value)
    End Function

    Private Function retornaDisciplinas(ByVal c1 As List(Of Cursos.Curso.Disciplina), disciplinas As Dictionary(Of Integer, String)) As Dictionary(Of Integer, String)
        For Each cursoDisciplina As Cursos.Curso.Disciplina In c1
            ' Subjects already in the dictionary, including the fixed ones, are skipped, so each
            ' one costs at most one DaDisciplina lookup.
            If Not disciplinas.ContainsKey(cursoDisciplina.IDDisciplina) Then
                Dim dtoDisciplinas As DALDTOs.DTODisciplinas = (New EnsinoBasico.CurriculosServiceNovoLayout).DaDisciplina(cursoDisciplina.IDDisciplina)
                disciplinas.Add(dtoDisciplinas.Pk_Disciplina, dtoDisciplinas.NomeExtenso)
            End If
        Next
        Return disciplinas
    End Function

    Public Sub ApagaExame(ByVal pkExameTransicao As Integer)

        ' Deletes only by the exam key. PodeApagarExame is the check for whether any student
        ' already has a grade.
        DALENSINOBASICO.ExameTransicao.Delete(pkExameTransicao)

    End Sub


    ''' <summary>
    ''' Returns False as soon as any student row for the exam has a grade above 0. It returns True
    ''' otherwise, including when the exam has no student rows.
    ''' </summary>
    Public Function PodeApagarExame(ByVal pkExameTransicao As Integer) As Boolean

        Dim colExameTransicao As New DALENSINOBASICO.ExameTransicaoAlunoCollection
        colExameTransicao.Where(DALENSINOBASICO.ExameTransicaoAluno.Columns.Fk_ExameTransicao, pkExameTransicao).Load()

        If colExameTransicao.Count > 0 Then
            For Each linha As DALENSINOBASICO.ExameTransicaoAluno In colExameTransicao
                If linha.Nota > 0 Then
                    Return False
                End If
            Next
        Else
            Return True
        End If
        Return True

    End Function

End Class
