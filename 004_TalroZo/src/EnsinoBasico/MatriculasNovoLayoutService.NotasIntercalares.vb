' Builds the per-subject list of interim grades for one student in one class, and derives a
' textual pass or transition verdict from an enrolment. The grade list merges two sources: regular
' enrolment lines joined to the interim-grade table, and subjects added to the student's
' curriculum, which carry their own grade columns. Both queries share one status dictionary and
' produce the same DTO type, told apart by a flag. The two verdict methods apply identical rules
' and differ only in how the enrolment row is selected. A last helper reaches a school year
' through the enrolment's class.
Imports InovarDal
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class MatriculasNovoLayoutService

        Public Function DaListaDisciplinasAlunoTurmaComNotasIntercalares(
            ByVal pkTurma As Integer,
            ByVal pkAluno As Integer,
            ByVal soMatriculado As Boolean) As List(Of DALDTOs.DTODisciplinasAlunoComNotas)

            ' Filled first with the regular subjects in curriculum order, then with the added
            ' subjects in the order the second query returns them.
            Dim _disciplinasSelecionadas = New List(Of DALDTOs.DTODisciplinasAlunoComNotas)
            ' Reused verbatim as both the SELECT list and the GROUP BY list, so a column added
            ' here is grouped automatically. Grouping by every selected column collapses rows
            ' duplicated by the joins, for example several DistribuicaoCurricular rows for one
            ' curriculum entry.
            Dim columnsMetricasAvaliacao As String = String.Join(", ",
                   {DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1P,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea1Periodo,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2P,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea2Periodo,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3P,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea3Periodo,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Pk_LinhaMatriculaNotasIntercalares,
                    DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula,
                    DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                    "MC." & DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
                    DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula,
                    DALENSINOBASICO.Matricula.Columns.AlunoComNEE,
                    DALENSINOBASICO.Matricula.Columns.Fk_Nivel,
                    DALENSINOBASICO.Matricula.Columns.AlunoPIEF,
                    DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo,
                    DALENSINOBASICO.Matricula.Columns.Cei,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1PDescricao,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1PPositiva,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2PDescricao,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2PPositiva,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3PDescricao,
                    DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3PPositiva
                 })

            ' The notes table is LEFT joined, so a subject whose enrolment line has no
            ' interim-grade row still appears, with null grade columns. The class filter uses
            ' OfertaCurricular's turma, and only curriculum entries whose distribution has
            ' Fk_TipoAvaliacao above zero are kept. Student and class are bound as parameters, not
            ' concatenated.
            Dim strSql As String = "SELECT " & columnsMetricasAvaliacao _
                & " FROM " & DALENSINOBASICO.Tables.Disciplina & " INNER JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " MC ON " _
                & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " INNER JOIN " _
                & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " INNER JOIN " _
                & DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " INNER JOIN " _
                & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " LEFT OUTER JOIN " _
                & DALENSINOBASICO.Tables.LinhaMatriculaNotasIntercalare & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula & " INNER JOIN " _
                & DALENSINOBASICO.Tables.Matricula & " M ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " INNER JOIN " _
                & DALENSINOBASICO.Tables.DistribuicaoCurricular & " DC ON " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = DC." & DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular _
                   & " WHERE (" & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = @pkAluno" _
               & ") AND ( " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma)" _
                & " AND DC." & DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " > 0"
            ' Narrows to enrolment lines whose status is 1 or 8 and to enrolments whose status is
            ' 1, 6 or 8. Both conditions must hold.
            If soMatriculado Then _
                strSql &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8) AND " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6, 8)"
            ' Ordered by the curriculum's Ordem so the regular subjects come out in curriculum
            ' sequence.
            strSql &= " GROUP BY " & columnsMetricasAvaliacao & " ORDER BY MC." & DALENSINOBASICO.MatrizCurricular.Columns.Ordem

            ' Instance used only for TryGetValue conversions with a default of 0. HashSituacao
            ' below is called on the type itself.
            Dim servicoUtil As New UtilService()
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter(Of Integer)("pkAluno", pkAluno), SQL.Parameter(Of Integer)("pkTurma", pkTurma))

            ' Select de disciplinas dos adicionamentos de projetos curriculares
            Dim columns As String() = {DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                    DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                    DALENSINOBASICO.Tables.AdicaoCurriculoAluno & ".*",
                    DALENSINOBASICO.Matricula.Columns.AlunoComNEE & " NEE",
                    DALENSINOBASICO.Matricula.Columns.AlunoPIEF & " PIEF",
                    DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo & " CurriculoAlternativo",
                    DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " FK_Nivel",
                   DALENSINOBASICO.Matricula.Columns.Cei & " CEI"
                   }
            ' SubSonic builds the SELECT and the joins, and the WHERE is appended to the returned
            ' string so the same named parameters can be bound through SQL.Q. The enrolment
            ' columns are aliased (NEE, PIEF, CurriculoAlternativo, FK_Nivel, CEI), and the second
            ' loop reads them by those exact aliases. Here the class filter is the enrolment's own
            ' Fk_Turma.
            strSql = DALENSINOBASICO.DB.Select(columns) _
            .From(DALENSINOBASICO.Disciplina.Schema) _
            .InnerJoin(DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn) _
            .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn) _
            .BuildSqlStatement _
            & " WHERE " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " = @pkAluno AND " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma"

            Dim dtDisciplinasAdicionadas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter(Of Integer)("pkAluno", pkAluno), SQL.Parameter(Of Integer)("pkTurma", pkTurma))

            'Dicionário de situações de matrícula
            Dim lstIdsSituacaoMatricula = Enumerable.Concat(
                  dt.Distinct(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula),
                  dtDisciplinasAdicionadas.Distinct(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula)).ToList
            ' Status ids from both result sets are concatenated, so an id found in both tables is
            ' passed twice. Descriptions are then looked up per row by id.
            Dim dicSituacoes = UtilService.HashSituacao(lstIdsSituacaoMatricula)

            ' Each grouped row becomes one DTO for a regular enrolment line.
            For Each row As DataRow In dt.Rows
                ' The three period grades are read as strings.
                Dim nota1P As String = row.Try(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1P)
                Dim nota2P As String = row.Try(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2P)
                Dim nota3P As String = row.Try(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3P)
                ' A missing status defaults to 0. An id absent from the dictionary leaves the
                ' description empty instead of throwing.
                Dim idSituacaoMatricula = row.Try(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
                Dim descricaoSituacao As String = ""
                If dicSituacoes.ContainsKey(idSituacaoMatricula) Then
                    descricaoSituacao = dicSituacoes(idSituacaoMatricula).Descricao
                End If

                ' Argument order matters. Each period's grade is followed by its alínea id,
                ' defaulting to 0, then come the notes-row key and the enrolment-line key. The
                ' False flag marks a regular line. For a subject with no interim-grade row, the
                ' notes key becomes 0 while the enrolment-line key is still set.
                Dim dtoDisciplina = New DALDTOs.DTODisciplinasAlunoComNotas(
                    row(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina),
                    row(DALENSINOBASICO.Disciplina.Columns.NomeExtenso),
                    Enumeracoes.TipoAvaliacao.Intercalares, nota1P, servicoUtil.TryGetValue(Of Integer)(row(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea1Periodo), 0),
                    nota2P, servicoUtil.TryGetValue(Of Integer)(row(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea2Periodo), 0),
                    nota3P, servicoUtil.TryGetValue(Of Integer)(row(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea3Periodo), 0),
                    servicoUtil.TryGetValue(Of Integer)(row(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Pk_LinhaMatriculaNotasIntercalares), 0), servicoUtil.TryGetValue(Of Integer)(row(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula), 0),
                    idSituacaoMatricula, descricaoSituacao, False,
                    row.Try(Of Boolean)(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False),
                    row.Try(DALENSINOBASICO.Matricula.Columns.Fk_Nivel, 0),
                     row.Try(Of Boolean)(DALENSINOBASICO.Matricula.Columns.AlunoPIEF, False), row.Try(Of Boolean)(DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo, False), row.Try(Of Boolean)(DALENSINOBASICO.Matricula.Columns.Cei, False),
                    row.Try(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1PDescricao), row.Try(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2PDescricao), row.Try(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3PDescricao),
                     row.Try(Of Boolean)(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota1PPositiva, False), row.Try(Of Boolean)(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota2PPositiva, False), row.Try(Of Boolean)(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Nota3PPositiva, False),
                    0)
                ' Added in the SQL order, so regular subjects keep the MC.Ordem sequence.
                _disciplinasSelecionadas.Add(dtoDisciplina)
            Next

            ' Disciplinas adicionadas
            For Each dr As DataRow In dtDisciplinasAdicionadas.Rows
                ' Added subjects store their interim grades on the AdicaoCurriculoAluno row
                ' itself, in columns suffixed Intercalar.
                Dim nota1P As String = dr.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PIntercalar)
                Dim nota2P As String = dr.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PIntercalar)
                Dim nota3P As String = dr.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PIntercalar)

                ' Same fallback as the first loop: status 0, and an empty description when the id
                ' is not in the dictionary.
                Dim idSituacaoMatricula = servicoUtil.TryGetValue(Of Integer)(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula), 0)
                Dim descricaoSituacao As String = ""
                If dicSituacoes.ContainsKey(idSituacaoMatricula) Then
                    descricaoSituacao = dicSituacoes(idSituacaoMatricula).Descricao
                End If

                ' The AdicaoCurriculoAluno key takes the notes-key slot and 0 fills the
                ' enrolment-line slot. True marks the entry as an added subject. Enrolment flags
                ' are read through the aliases given in the second query.
                Dim dtoDisciplina = New DALDTOs.DTODisciplinasAlunoComNotas(dr(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina),
                                                                           dr(DALENSINOBASICO.Disciplina.Columns.NomeExtenso), Enumeracoes.TipoAvaliacao.Intercalares,
                                                                           nota1P, servicoUtil.TryGetValue(Of Integer)(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea1PeriodoIntercalar), 0),
                                                                           nota2P, servicoUtil.TryGetValue(Of Integer)(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea2PeriodoIntercalar), 0),
                                                                           nota3P, servicoUtil.TryGetValue(Of Integer)(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea3PeriodoIntercalar), 0), servicoUtil.TryGetValue(Of Integer)(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno), 0), 0,
                                                                         idSituacaoMatricula, descricaoSituacao, True,
                                                                         dr.Try(Of Boolean)("NEE", False), dr.Try("FK_Nivel", 0),
                                                                         dr.Try(Of Boolean)("PIEF", False), dr.Try(Of Boolean)("CurriculoAlternativo", False), dr.Try(Of Boolean)("CEI", False),
                                                                         dr.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PIntercalarDescricao), dr.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PIntercalarDescricao), dr.Try(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PIntercalarDescricao),
                  dr.Try(Of Boolean)(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PIntercalarPositiva, False), dr.Try(Of Boolean)(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PIntercalarPositiva, False), dr.Try(Of Boolean)(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PIntercalarPositiva, False),
                                                                           0)

                ' Added subjects always follow every regular subject in the returned list.
                _disciplinasSelecionadas.Add(dtoDisciplina)
            Next

            ' Returns an empty list when neither query yields rows.
            Return _disciplinasSelecionadas
        End Function

        ''' <summary>
        ''' Filters only by student and class and then reads just the first row. When several
        ''' enrolments match, the order of the result set decides which one is used.
        ''' </summary>
        <Obsolete("Pode devolver uma menção errada caso o aluno tenha mais que 1 matrícula na mesma turma. Usar ListarMencaoByIdMatricula.")>
        Public Function ListarMencao(ByVal idAluno As Integer, ByVal idTurma As Integer) As String
            ' Each selected column gets an alias through Group, and the DataRow lookups below
            ' depend on those alias names.
            Dim consulta = DALENSINOBASICO.DB.Select(
                DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.Group("Fk_SituacaoMatricula"),
                DALENSINOBASICO.LinhaMatricula.TransitaAnoColumn.Group("TransitaAno"),
                DALENSINOBASICO.Matricula.TransitaExtensoColumn.Group("TransitaExtenso"),
                DALENSINOBASICO.Matricula.AlunoPIEFColumn.Group("PIEF"),
                DALENSINOBASICO.Matricula.AlunoComNEEColumn.Group("NEE"),
                DALENSINOBASICO.Matricula.Fk_NivelColumn.Group("Fk_Nivel"))

            ' Executes immediately and takes the first table of the returned DataSet.
            Dim dt = consulta.From(DALENSINOBASICO.Matricula.Schema).
                InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).
                And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                ExecuteDataSet().Tables(0)

            ' No enrolment for this student and class yields an empty string, not an exception.
            If dt.Rows.Count = 0 Then
                Return ""
            End If

            ' Only this first row is considered, whatever the row count.
            Dim dr As DataRow = dt.Rows(0)

            'Declaração variaveis
            Dim transita As Integer = 0

            ' A non-empty TransitaExtenso wins outright. A null value compares equal to "" in VB,
            ' so it falls through, but a whitespace-only value is returned as is.
            If dr.Try("TransitaExtenso") <> "" Then
                Return dr.Try("TransitaExtenso")
            End If

            ' transita encodes the outcome: 0 means not passing, 1 passing, 6 status 6, and -1
            ' unknown. A missing status defaults to 1, so it does not trigger 6.
            If dr.Try("Fk_SituacaoMatricula", 1) = 6 Then
                transita = 6
            End If

            ' Checked after the status, so TransitaAno true overrides 6. For example, status 6
            ' with TransitaAno true gives 1 and therefore "Transita".
            If dr.Try(Of Boolean)("TransitaAno", False) Then
                transita = 1
            End If

            ' Checked last, so a null TransitaAno forces -1 even when the status set 6, and the
            ' result is then an empty string.
            If dr.Item("TransitaAno") Is DBNull.Value Then
                transita = -1
            End If
            Dim niveisValidosTexto As Integer() = New Integer() {8, 10, 13}
            ' For levels 8, 10 and 13, the wording switches to Aprovado or Não Aprovado. Any other
            ' transita value falls through to the generic branch, which returns "" for both 6 and
            ' -1.
            If niveisValidosTexto.Contains(dr.Try("Fk_Nivel", 0)) Then
                If transita = 1 Then
                    Return "Aprovado"
                ElseIf transita = 0 Then
                    Return "Não Aprovado"
                End If
            End If

            ' transita of 6 or -1 ends here as an empty string. Only an explicit TransitaAno true
            ' or false yields a verdict.
            If transita = 1 Then
                Return "Transita"
            ElseIf transita = 0 Then
                Return "Não Transita"
            Else
                Return ""
            End If


        End Function

        ''' <summary>
        ''' Same verdict rules as ListarMencao, but the enrolment is selected by its primary key
        ''' together with the class, so at most one enrolment is involved.
        ''' </summary>
        Public Function ListarMencaoByIdMatricula(ByVal idMatricula As Integer, ByVal idTurma As Integer) As String
            Dim consulta = DALENSINOBASICO.DB.Select(
                DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.Group("Fk_SituacaoMatricula"),
                DALENSINOBASICO.LinhaMatricula.TransitaAnoColumn.Group("TransitaAno"),
                DALENSINOBASICO.Matricula.TransitaExtensoColumn.Group("TransitaExtenso"),
                DALENSINOBASICO.Matricula.AlunoPIEFColumn.Group("PIEF"),
                DALENSINOBASICO.Matricula.AlunoComNEEColumn.Group("NEE"),
                DALENSINOBASICO.Matricula.Fk_NivelColumn.Group("Fk_Nivel"))

            ' Filters on Pk_Matricula instead of Fk_Aluno. With no row for that enrolment in this
            ' class, the method returns "".
            Dim dt As DataTable = consulta.From(DALENSINOBASICO.Matricula.Schema).
                InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).
                And(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula).
                ExecuteDataSet().Tables(0)

            If dt.Rows.Count = 0 Then
                Return ""
            End If

            ' Only the first row is read, even though the join can return several enrolment lines
            ' for the one enrolment.
            Dim dr As DataRow = dt.Rows(0)

            'Declaração variaveis
            Dim transita As Integer = 0

            ' Unlike ListarMencao, a whitespace-only TransitaExtenso is ignored here and the rules
            ' below decide.
            If Not String.IsNullOrWhiteSpace(dr.Try("TransitaExtenso")) Then
                Return dr.Try("TransitaExtenso")
            End If

            ' A missing status defaults to 1, so transita stays 0 unless TransitaAno sets it.
            If dr.Try("Fk_SituacaoMatricula", 1) = 6 Then
                transita = 6
            End If

            ' Overrides status 6. For example, status 6 with TransitaAno true gives 1, which reads
            ' "Transita", or "Aprovado" at levels 8, 10 and 13.
            If dr.Try(Of Boolean)("TransitaAno", False) Then
                transita = 1
            End If

            ' Runs last, so a null TransitaAno always ends with an empty string.
            If dr.Item("TransitaAno") Is DBNull.Value Then
                transita = -1
            End If
            Dim niveisValidosTexto As Integer() = New Integer() {8, 10, 13}
            ' Levels 8, 10 and 13 use the Aprovado wording. Values 6 and -1 fall through to the
            ' final branch.
            If niveisValidosTexto.Contains(dr.Try("Fk_Nivel", 0)) Then
                If transita = 1 Then
                    Return "Aprovado"
                ElseIf transita = 0 Then
                    Return "Não Aprovado"
                End If
            End If

            ' Reached for other levels, or for levels 8, 10 and 13 when transita is 6 or -1. In
            ' that second case it returns "".
            If transita = 1 Then
                Return "Transita"
            ElseIf transita = 0 Then
                Return "Não Transita"
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Two separate loads: the enrolment by its key, then its class by Fk_Turma. AnoLectivo is
        ''' read from the class, not from the enrolment.
        ''' </summary>
        Public Function DaAnoLectivoDaMatricula(pkMatricula As Integer) As Integer

            Dim matricula As New DALENSINOBASICO.Matricula(pkMatricula)
            Dim turma As New DALENSINOBASICO.Turma(matricula.Fk_Turma)
            Return turma.AnoLectivo

        End Function


    End Class
End Namespace
