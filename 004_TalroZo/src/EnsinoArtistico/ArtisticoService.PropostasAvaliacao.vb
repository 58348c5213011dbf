' Builds, for a professor and a school year, the list of disciplines they teach and the student
' lists used for assessment proposals in the artistic teaching area. DaListaAlunosTurmaEDisciplina
' does the data work: it takes the student ids returned by ArtisticoServiceNew and runs two raw
' SQL queries. The first finds the shift offers. The second loads the enrolment rows, which are
' then enriched with identity, situation and class data. The proposal methods call it with
' excluiNF set to True. They then hand the students either to TurmaServiceNovoLayout or, per
' class, to AvaliacaoPropostasService for the semester layout.
Option Strict Off
Imports System.Web
Imports MilaLia.Core
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports TalroZo.Semestres

Namespace EnsinoArtistico
    Partial Public Class ArtisticoService

        ''' <summary>
        ''' Joins disciplines to the student-discipline-professor links for the given professor and
        ''' year. DISTINCT over the three selected columns yields one entry per discipline, however
        ''' many students are linked.
        ''' </summary>
        Public Function DaListadeDisciplinasComGrupoDeAlunosPorProfessor(Pk_Professor As Integer, anolectivo As Integer) As List(Of Global.TalroZo.DALDTOs.DTODisciplinas)
            Return DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, Disciplina.Columns.NomeReduzido).From(AlunosDisciplinaProfessor.Schema).InnerJoin(Disciplina.Pk_DisciplinaColumn, AlunosDisciplinaProfessor.Fk_DisciplinaColumn).Where(AlunosDisciplinaProfessor.Columns.Fk_Professor).IsEqualTo(Pk_Professor).And(AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anolectivo).ExecuteTypedList(Of DTODisciplinas)()
        End Function

        ''' <summary>
        ''' Loads the students, classes and shift offers for the professor, discipline, year, grade
        ''' and class. It passes these three lists unchanged to TurmaServiceNovoLayout, which builds
        ''' the proposal rows.
        ''' </summary>
        Public Function DaListaDeAlunosComPropostasAvaliacao(ByVal pkDisciplina As Int32, ByVal pkPofessorSelecionado As Int32, ByVal grau As Int32, ByVal art As Boolean, ByVal anoletivo As Integer, pkTurma As Integer) As List(Of Global.TalroZo.DALDTOs.DTOAlunoPropostaAvaliacao)

            Dim alunosEoutrasinfo = New DTOAlunosOfertaTurnoTurmas()
            alunosEoutrasinfo = (New ArtisticoService()).DaListaAlunosTurmaEDisciplina(pkPofessorSelecionado, pkDisciplina, anoletivo, True, art, grau, pkTurma)

            Return (New Global.TalroZo.EnsinoBasico.TurmaServiceNovoLayout()).DaListaDeAlunosComPropostasAvaliacao(alunosEoutrasinfo.lAlunos, alunosEoutrasinfo.lTurmas, pkDisciplina, alunosEoutrasinfo.lOfertasTurno)

        End Function

        ''' <summary>
        ''' Semester variant: the students are converted to the semester DTO and grouped by
        ''' FK_Turma. Each group gets its own BuildAvaliacoesPropostas call with the same offer ids,
        ''' matrix discipline, periods, user and ip.
        ''' </summary>
        Public Function DaListaDeAlunosComPropostasAvaliacaoSemestres(ByVal pkDisciplina As Int32, ByVal pkPofessorSelecionado As Int32, ByVal grau As Int32, ByVal art As Boolean, ByVal anoletivo As Integer, pkTurma As Integer, idsOfertasTurno As List(Of Integer), idMatrizCurricular As Integer, periodos As List(Of GalmelioDal.IdentOrmModel.OrganizacaoPeriodo), user As String, ip As String) As List(Of Global.TalroZo.Semestres.DTOAlunoPropostaAvaliacao)

            Dim alunosEoutrasinfo = New DTOAlunosOfertaTurnoTurmas()
            alunosEoutrasinfo = (New ArtisticoService()).DaListaAlunosTurmaEDisciplina(pkPofessorSelecionado, pkDisciplina, anoletivo, True, art, grau, pkTurma)

            Dim alunosPropostas = ConvertAlunosToAlunosPropostasSemestres(alunosEoutrasinfo.lAlunos)
            ' The discipline is resolved once from the curricular matrix and then reused for every
            ' class group in the loop.
            Dim disciplinaMatriz = AvaliacaoPropostasService.GetDisciplinaObjectFromMatriz(idMatrizCurricular)

            Dim result As New List(Of Global.TalroZo.Semestres.DTOAlunoPropostaAvaliacao)
            For Each groupOfAlunos In alunosPropostas.GroupBy(Function(x) x.FK_Turma)
                Dim lPropostas = AvaliacaoPropostasService.BuildAvaliacoesPropostas(groupOfAlunos.ToList(), groupOfAlunos.Key, idsOfertasTurno, disciplinaMatriz, periodos, user, ip)
                ' Groups that yield no proposals add nothing, so a class with no proposals leaves
                ' no trace in the result.
                If lPropostas.Any Then
                    result.AddRange(lPropostas)
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Overload without a class. It returns the six-argument overload's result with pkTurma 0,
        ''' and that value turns off the class filter in DaListaAlunosTurmaEDisciplina.
        ''' </summary>
        Public Function DaListaDeAlunosComPropostasAvaliacao(ByVal pkDisciplina As Int32, ByVal pkProfessor As Int32, ByVal grau As Int32, ByVal art As Boolean, ByVal anoletivo As Integer) As List(Of Global.TalroZo.DALDTOs.DTOAlunoPropostaAvaliacao)

            Dim alunosEoutrasinfo = New DTOAlunosOfertaTurnoTurmas()
            alunosEoutrasinfo = (New ArtisticoService()).DaListaAlunosTurmaEDisciplina(pkProfessor, pkDisciplina, anoletivo, True, art, grau, 0)

            Return DaListaDeAlunosComPropostasAvaliacao(pkDisciplina, pkProfessor, grau, art, anoletivo, 0)

        End Function

        ''' <summary>
        ''' Maps each student to the semester proposal DTO by position. Three of the constructor's
        ''' slots always get empty strings, and the rest come from the student's enrolment and
        ''' situation fields.
        ''' </summary>
        Private Function ConvertAlunosToAlunosPropostasSemestres(alunos As List(Of DTOAlunoDaTurmaEDisciplina)) As List(Of Global.TalroZo.Semestres.DTOAlunoPropostaAvaliacao)
            Return (From al As DTOAlunoDaTurmaEDisciplina In alunos
                Select New Global.TalroZo.Semestres.DTOAlunoPropostaAvaliacao(al.Ordem, al.Processo, al.NomeAluno, al.DescricaoSituacaoDisciplina, al.DataSituacaoDisciplina, al.FK_LinhaMatricula, al.FK_TipoAvaliacao, al.FK_Situacao, al.AbreviaturaSituacao, al.FK_SituacaoDisciplina, al.PK_Aluno, "", "", "", al.NEE, al.FK_Disciplina, al.FK_Ano, al.PIEF, al.CurriculoAlternativo, al.CEI, al.DataSituacao, al.FK_Matricula, al.FK_Turma, al.Grau)).ToList()
        End Function

        ''' <summary>
        ''' Returns a DTOAlunosOfertaTurnoTurmas with three lists: the shift-offer ids, the class id
        ''' of each kept row, and one student entry per enrolment row. A grau below zero or a
        ''' pkTurma of zero or less drops that filter.
        ''' </summary>
        Public Function DaListaAlunosTurmaEDisciplina(ByVal pk_Professor As Int32, ByVal pkDisciplina As Int32, ByVal anoLetivo As Integer, ByVal excluiNF As Boolean, ByVal art As Boolean, grau As Int32, pkTurma As Integer) As DTOAlunosOfertaTurnoTurmas
            Dim result = New DTOAlunosOfertaTurnoTurmas()
            Dim idsAlunos = ArtisticoServiceNew.GetIdsAlunosDoProfessorDisciplinaOUDisciplina(pk_Professor, pkDisciplina, anoLetivo)
            ' With no ids the IN list below would be "()", which is not valid SQL, so the method
            ' returns the freshly built, unfilled result instead.
            If Not idsAlunos.Any Then
                Return result
            End If
            ' The ids are inlined as a literal list; ids 5 and 8 give "(5,8)".
            Dim listaAlunosSFiltro = "(" & String.Join(",", idsAlunos) & ")"
            Dim strqry As String
            ' The first query uses the SubSonic builder only for the SELECT DISTINCT and FROM
            ' clauses. The joins are then appended as text, linking each enrolment to its line,
            ' shift offer, curricular offer, matrix, distribution, offer professor and class.
            strqry = DB.Select("DISTINCT " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName).From(Matricula.Schema).BuildSqlStatement
            strqry = strqry + " INNER JOIN " + Tables.LinhaMatricula + " ON " + Matricula.Schema.QualifiedName + "." + Matricula.Columns.Pk_Matricula + " = " + LinhaMatricula.Schema.QualifiedName + "." + LinhaMatricula.Columns.Fk_Matricula
            strqry = strqry + " INNER JOIN " + Tables.OfertaTurno + " ON " + LinhaMatricula.Schema.QualifiedName + "." + LinhaMatricula.Columns.Fk_OfertaTurno + " = " + OfertaTurno.Schema.QualifiedName + "." + OfertaTurno.Columns.Pk_OfertaTurno
            strqry = strqry + " INNER JOIN " + Tables.OfertaCurricular + " ON " + OfertaTurno.Columns.Fk_OfertaCurricular + " = " + OfertaCurricular.Schema.QualifiedName + "." + OfertaCurricular.Columns.Pk_OfertaCurricular
            strqry = strqry + " INNER JOIN " + Tables.MatrizCurricular + " ON " + OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName + " = " + MatrizCurricular.Schema.QualifiedName + "." + MatrizCurricular.Columns.Pk_MatrizCurricular
            strqry = strqry + " INNER JOIN " + Tables.DistribuicaoCurricular + " ON " + MatrizCurricular.Schema.QualifiedName + "." + MatrizCurricular.Columns.Pk_MatrizCurricular + " = " + DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName
            strqry = strqry + " inner join " + Tables.OfertaProfessor + " ON " + OfertaProfessor.Fk_OfertaTurnoColumn.QualifiedName + " = " + OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName
            strqry = strqry + " inner join " + Tables.Turma + " ON " + Turma.Pk_TurmaColumn.QualifiedName + " = " + OfertaCurricular.Fk_TurmaColumn.QualifiedName

            strqry = strqry + " WHERE " + Matricula.Fk_AlunoColumn.QualifiedName + " IN " + listaAlunosSFiltro

            strqry = strqry + " AND " + MatrizCurricular.Columns.Fk_Disciplina + " = @pkDisciplina"
            strqry = strqry + " AND " + OfertaProfessor.Columns.Fk_Professor + " = @pk_Professor"
            strqry = strqry + " AND " + Turma.Columns.AnoLectivo + " = @anoLetivo"
            ' isnull maps a missing grade to 0, so with grau 0 lines that have no grade also
            ' match.
            If grau >= 0 Then
                strqry = strqry + " AND " + "isnull(" + LinhaMatricula.Columns.Grau + ", 0)" + " =  @grau "
            End If
            If pkTurma > 0 Then
                strqry = strqry + " AND " + Turma.Pk_TurmaColumn.QualifiedName + "= @pkTurma "
            End If

            ' All five parameters are always supplied, even when the grau or class clause was not
            ' appended, so the command gets the same parameter set either way.
            Dim DT2 As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strqry, SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina), SQL.Parameter(Of Integer)("pk_Professor", pk_Professor), SQL.Parameter(Of Integer)("anoLetivo", anoLetivo), _
                                               SQL.Parameter(Of Integer)("grau", grau), SQL.Parameter(Of Integer)("pkTurma", pkTurma))
            Dim lofertasTurno = DT2.Distinct
            result.lOfertasTurno = lofertasTurno

            Dim strQryFinal As String

            ' The second query uses the same joins through the builder and selects the enrolment,
            ' line, matrix, distribution and offer fields needed for each student entry. The
            ' enrolment's own class is aliased FK_TurmaNaTurma so it is kept apart from the
            ' offer's class.
            strQryFinal = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula & " Pk_Matricula", Matricula.Columns.NumeroOrdemTurma, _
                                    Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_SituacaoDaMatricula, Matricula.Columns.DataMatricula, Matricula.Columns.DataSituacaoDaMatricula, Matricula.Columns.AlunoPIEF & " PIEF", Matricula.Columns.AlunoComNEE & " NEE", Matricula.Fk_TurmaColumn.QualifiedName & " FK_TurmaNaTurma", _
                                    LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula", LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " Fk_SituacaoMatricula", LinhaMatricula.Columns.TransitaAno, LinhaMatricula.Columns.DataSituacao, _
                                    DistribuicaoCurricular.Columns.Fk_TipoAvaliacao, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, Matricula.Columns.Fk_Nivel, Matricula.Columns.CurriculoAlternativo, Matricula.Columns.Cei, _
                                    OfertaCurricular.Fk_TurmaColumn.QualifiedName, OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName, LinhaMatricula.GrauColumn.QualifiedName & "Grau").From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                . InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                . InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                . InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                . InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                . InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                . InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement()

            ' This WHERE repeats the student, year, discipline, grade and class filters, but not
            ' the professor clause of the first query. The students are therefore bounded only by
            ' the id list from ArtisticoServiceNew.
            strQryFinal = strQryFinal & " WHERE " & Matricula.Fk_AlunoColumn.QualifiedName & " IN " & listaAlunosSFiltro
            strQryFinal = strQryFinal & " AND " & Turma.Columns.AnoLectivo & " = @anoLetivo"
            strQryFinal = strQryFinal & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina"
            If grau >= 0 Then
                strQryFinal = strQryFinal & " AND " + "isnull(" + LinhaMatricula.Columns.Grau + ", 0)" + " = @grau "
            End If

            If pkTurma > 0 Then
                strQryFinal = strQryFinal + " AND " + Turma.Pk_TurmaColumn.QualifiedName + "= @pkTurma "
            End If

            Dim DT As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strQryFinal, SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina), SQL.Parameter(Of Integer)("pk_Professor", pk_Professor), SQL.Parameter(Of Integer)("anoLetivo", anoLetivo), _
                               SQL.Parameter(Of Integer)("grau", grau), SQL.Parameter(Of Integer)("pkTurma", pkTurma))

            Dim alunosDaTurmaEDisciplina As New List(Of DTOAlunoDaTurmaEDisciplina)
            ' Identity data is fetched once for all distinct student ids and then looked up per
            ' row by id.
            Dim identAlunos = DaIdentAlunos(DT.Distinct(Matricula.Columns.Fk_Aluno))

            ' Situation ids come from both the enrolment and its line, so a single HashSituacao
            ' lookup covers both abbreviations used below.
            Dim idsSituacao = DT.Distinct(Matricula.Columns.Fk_SituacaoDaMatricula).Concat(DT.Distinct(LinhaMatricula.Fk_SituacaoMatriculaColumn.ColumnName)).ToList
            Dim hashSituacoes = HashSituacao(idsSituacao)

            Dim uService = New Global.TalroZo.GLOBAL_.UtilService()

            Dim turmas = New List(Of Integer)
            For Each dr As DataRow In DT.Rows

                Dim fk_aluno = dr.Try(Of Integer)(Matricula.Columns.Fk_Aluno, 0)
                Dim ident = identAlunos(fk_aluno)
                ' Rows whose student has an empty or missing name are skipped entirely. They add
                ' neither a student entry nor a class id.
                If uService.TryGetValue(Of String)(ident.Nome, "") = "" Then
                    Continue For
                End If
                ' A null situation on either the enrolment or the line is treated as situation 1.
                Dim fk_SituacaoDaMatricula = uService.TryGetValue(Of Integer)(dr(Matricula.Columns.Fk_SituacaoDaMatricula), 1)
                Dim fk_SituacaoDaLinhaMatricula = uService.TryGetValue(Of Integer)(dr(LinhaMatricula.Columns.Fk_SituacaoMatricula), 1)

                Dim AbreviaturaSituacao As String = hashSituacoes(fk_SituacaoDaMatricula).Abreviatura
                Dim DescricaoSituacao As String = hashSituacoes(fk_SituacaoDaMatricula).Descricao

                Dim abreviaturaLinhaMatricula As String = hashSituacoes(fk_SituacaoDaLinhaMatricula).Abreviatura
                ' 1900-01-01 stands in for a null date. Only years after 1900 are formatted with
                ' To_ddmmyyyy_ZeroPadded, and any other date gives an empty string.
                Dim dt_acao As Date = dr.Try(Of Date)(LinhaMatricula.Columns.DataSituacao, #1/1/1900#)
                Dim dataAcao As String
                If dt_acao.Year > 1900 Then
                    dataAcao = dt_acao.To_ddmmyyyy_ZeroPadded
                Else
                    dataAcao = ""
                End If
                Dim NumeroOrdem As Integer = uService.TryGetValue(Of Integer)(dr(Matricula.Columns.NumeroOrdemTurma), 0)
                Dim Fk_turma = dr.Try("FK_TurmaNaTurma", 0)
                Dim grauaux = dr.Try("grau", 0)

                ' The class is loaded once per row, not once per class. Its id is added on every
                ' row, so lTurmas can hold repeats.
                Dim objTurma As DTOTurmas = (New EnsinoBasico.TurmaService()).DaTurma(dr.Try(OfertaCurricular.Columns.Fk_Turma, 0))
                turmas.Add(objTurma.PK_Turma)
                ' For example, NomeAnoEscolarFinal "X", NomeTurma "A" and grade 3 give " - Turma:
                ' X A - Grau:3". This text is appended to the student's name.
                Dim stringAnoTurmaGrau As String = " - Turma: " & objTurma.NomeAnoEscolarFinal & " " & objTurma.NomeTurma & " - Grau:" & grauaux
                Dim courseObj As New Curso("pk_curso", objTurma.FK_Curso)
                Dim codigoInterno = courseObj.Codigo_Interno
                ' The art argument is overwritten here from the class's course code, so from this
                ' point each row decides for itself whether it is articulated artistic.
                art = CursoArtisticoHelper.EArtisticoArticulado(codigoInterno)

                ' For articulated artistic classes past year 9, the year part of the label is
                ' replaced by ConverteAnosGrau of the class's school year.
                If art And objTurma.FK_Ano > 9 Then
                    stringAnoTurmaGrau = " - Turma: " & CursoArtisticoHelper.ConverteAnosGrau(objTurma.AnoEscolar) & " " & objTurma.NomeTurma & " - Grau:" & grauaux
                End If


                ' When the enrolment itself is in situation 3, its abbreviation and its situation
                ' date replace those of the line. A missing date again gives an empty string.
                If fk_SituacaoDaMatricula = 3 Then
                    abreviaturaLinhaMatricula = hashSituacoes(fk_SituacaoDaMatricula).Abreviatura
                    Dim dt_acao2 As Date = dr.Try(Of Date)(Matricula.Columns.DataSituacaoDaMatricula, #1/1/1900#)

                    If dt_acao2.Year > 1900 Then
                        dataAcao = dt_acao2.To_ddmmyyyy_ZeroPadded
                    Else
                        dataAcao = ""
                    End If
                End If

                ' Each student entry combines the trimmed name plus the class and grade label, the
                ' line and enrolment situations with their abbreviations and description, the
                ' assessment type, the PIEF, NEE, alternative curriculum and CEI flags, and the
                ' grade. Missing values fall back to 0, False, an empty string or the 1900 date.
                Dim itemalunodadisciplinadaturma As DTOAlunoDaTurmaEDisciplina = New DTOAlunoDaTurmaEDisciplina(fk_aluno, ident.Nome.Trim & stringAnoTurmaGrau, dr.Try(Matricula.Columns.Pk_Matricula, 0), ident.NumeroProcesso, NumeroOrdem, fk_SituacaoDaMatricula, abreviaturaLinhaMatricula, uService.TryGetValue(Of Boolean)(dr(LinhaMatricula.Columns.TransitaAno), False), dr.Try(LinhaMatricula.Pk_LinhaMatriculaColumn.ColumnName, 0), objTurma.PK_Turma, fk_SituacaoDaLinhaMatricula, AbreviaturaSituacao, dataAcao, dr.Try(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao, 0), uService.TryGetValue(Of String)(dr(Matricula.Columns.DataMatricula), ""), _
                                                                                uService.TryGetValue(Of String)(dr(Matricula.Columns.DataSituacaoDaMatricula), ""), uService.TryGetValue(Of Boolean)(dr("PIEF"), False), uService.TryGetValue(Of Boolean)(dr("NEE"), False), dr.Try(AlunosDisciplinaProfessor.Fk_DisciplinaColumn.ColumnName, 0), dr.Try(Matricula.Columns.Fk_Nivel, 0), dr.Try(Of Boolean)(Matricula.Columns.CurriculoAlternativo, False), dr.Try(Of Boolean)(Matricula.Columns.Cei, False), dr.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0), dr.Try(Of DateTime)(Matricula.Columns.DataSituacaoDaMatricula, #1/1/1900#), DescricaoSituacao, dr.Try("Grau", 0))
                alunosDaTurmaEDisciplina.Add(itemalunodadisciplinadaturma)

            Next
            ' lTurmas and lAlunos are set only here, after the loop. The early return above leaves
            ' them as the constructor made them.
            result.lTurmas = turmas
            result.lAlunos = alunosDaTurmaEDisciplina

            Return result
        End Function

    End Class

End Namespace
