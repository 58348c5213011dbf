' Builds the secondary-school evaluation rows that AvaliacaoService hands out as
' DTOAlunoNotasFaltasDisciplina lists. GetDisciplinasSecundario works per enrolment. It reads the
' regular subject lines through Secundario_GetDatatableDisciplinasParaAvaliacoes, then the
' curriculum additions, attaches any prior qualification grades, and resolves situation ids
' against one shared dictionary. GetAlunosIntercalar works per class and subject instead,
' producing one row per student line, and calls GetOrdemTurmaExtraSecundario when a row's own
' class differs from the requested one. Queries go through the SubSonic query builder, except the
' subject query, whose filter is appended to the generated SQL as text.
Imports i9.Services.Params.Outputs
Imports System.Runtime.CompilerServices
Imports TalroZo.EnsinoBasico
Imports InovarDal
Imports InovarDal.DALCOPIDOC
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.DALSECRETARIA
Imports System.Web.Script.Serialization
Imports MilaLia.Core.Helper
Imports InovarDal.DALDOCENTES
Imports TalroZo.Semestres
Imports BriteRix
Imports TalroZo.EnsinoProfissionalCodigoEnumeradoService
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace Semestres
Partial Public Class AvaliacaoService

#Region "1º Secção"

#Region "Ensino Secundário"

#Region "Disciplinas Regulares"

    ''' <summary>
    ''' Returns one DTO per regular subject line of the enrolment, in curricular order, followed by
    ''' one DTO per curriculum addition. The qualification record, situation dictionary and current
    ''' situation are loaded once before both loops and shared by them. The regular pass reads
    ''' grades and exam marks from the grouped table, while additions get empty exam marks and turno
    ''' "1".
    ''' </summary>
    Public Shared Function GetDisciplinasSecundario(pkMatricula As Integer, fkAluno As Integer, fkTurma As Integer) As List(Of DTOAlunoNotasFaltasDisciplina)

        Dim disciplinas As New List(Of DTOAlunoNotasFaltasDisciplina)
        ' The Matricula loaded here supplies the current situation and the PIEF, NEE, CEI,
        ' alternative-curriculum, level and special-exam values that are copied into every DTO of
        ' both loops.
        Dim matricula As New DALENSINOBASICO.Matricula(pkMatricula)

        Dim result As DataTable = Secundario_GetDatatableDisciplinasParaAvaliacoes(pkMatricula, fkTurma)

        ' Curriculum additions of the enrolment, joined to Disciplina for the subject id and name.
        ' Unlike the regular query, there is no class filter and no situation exclusion, so every
        ' addition row of this matricula comes back.
        Dim tableAC As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " FkAluno", DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_TipoAvaliacao,
                                              DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula,
                                              DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                              DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Avaliacao
                                              ).From(DALENSINOBASICO.Disciplina.Schema).
            InnerJoin(DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
            InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn).
            Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteDataSet().Tables(0)


        ' Reads the course of the class through its curricular offers. DISTINCT collapses repeated
        ' courses, and only the first column of the first row is taken, so if the offers pointed
        ' to several courses only one of them would be used.
        Dim dc As Integer = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).From(DALENSINOBASICO.Turma.Schema).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
            InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
            Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(fkTurma).ExecuteDataSet().Tables(0).AsEnumerable()(0)(0)

        Dim IdcursoOficial As Integer = (New EnsinoSecundario.SecundarioService).DaIdCursoOficial(dc)

        ' Fetches the student's qualification record whose Activo is not 0. When none exists,
        ' every HabilNota field in both loops stays an empty string.
        Dim HabilitacaoSecundario As InovarDal.DALIDENT.HabilitacoesSecundario = InovarDal.DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fkAluno).ExecuteSingle(Of InovarDal.DALIDENT.HabilitacoesSecundario)

        ' Gathers the situation ids of the regular lines, of the additions and of the enrolment
        ' itself, so the one dictionary built next is made from the ids this method looks up.
        Dim SituacoesAvaliadas As List(Of Integer) = Distinct(Of Integer)(result, "Fk_SituacaoMatricula")
        SituacoesAvaliadas.AddRange(Distinct(tableAC, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula))
        SituacoesAvaliadas.Add(matricula.Fk_SituacaoDaMatricula)

        Dim hashSituacoes As Dictionary(Of Integer, SituacaoMatricula) = UtilService.HashSituacao(SituacoesAvaliadas)

        Dim pkAnoSituacaoAtual As Integer = matricula.Fk_SituacaoDaMatricula
        ' Resolved once outside the loops because every DTO, regular or addition, carries the same
        ' current-year situation.
        Dim tupleSituacaoAtual As Tuple(Of String, String) = GetAbreviaturaEDescricaoSituacao(pkAnoSituacaoAtual, hashSituacoes)

        ' Each row is one grouped subject line, already ordered by the matrix order in the query,
        ' so the DTOs keep that order.
        For Each row As DataRow In result.Rows
            Dim pkDisciplina As Integer = [Try](row, "Fk_Disciplina", 0)
            Dim nomeDisciplina As String = [Try](row, "NomeExtenso")
            Dim turno As String = [Try](row, "Numero")
            Dim tipoDisciplina As Integer = [Try](row, "Fk_TipoDisciplina", 0)
            Dim dataSituacao As Date = New GLOBAL_.UtilService().TryGetValue(Of Date)(row("DataSituacao"), New Date(1900, 1, 1))
            Dim grupoOpcao As Integer = [Try](row, "Fk_GrupoOpcaoDisciplinar", 0)
            Dim pkLinhMatricula = [Try](row, "Pk_LinhaMatricula", 0)

            ' Option groups 25, 26 and 43 append a suffix with no space. For example, a subject
            ' named "Inglês" in group 26 becomes "Inglês(LEII)". Any other group keeps the plain
            ' name.
            Select Case grupoOpcao
                Case 25
                    nomeDisciplina += "(LEI)"
                Case 26
                    nomeDisciplina += "(LEII)"
                Case 43
                    nomeDisciplina += "(LEIII)"
            End Select

            ' Numeric marks use 0 as the fallback. Final and CFD are kept as strings, so they
            ' reach the DTO without numeric conversion.
            Dim CIF As Integer = [Try](row, "CIF", 0)
            Dim notaE1F1 As Integer = [Try](row, "Exam1Fase1", 0)
            Dim notaE2F1 As Integer = [Try](row, "Exam2Fase1", 0)
            Dim notaE1F1EXT As Integer = [Try](row, "Exam1Fase1Externo", 0)
            Dim notaE2F1EXT As Integer = [Try](row, "Exam2Fase1Externo", 0)
            Dim notaFinal As String = [Try](row, "Final")
            Dim CFD As String = [Try](row, "CFD")

            ' Maps the IDAval code to letters: 1→P, 2→NP, 3→A, 4→NA, 5→AE. A code of 0 or any
            ' other value leaves an empty string.
            Dim Averbamento As Integer = [Try](row, "IDAval", 0)
            Dim AverbamentoSTR = ""
            Select Case Averbamento
                Case 1
                    AverbamentoSTR = "P"
                Case 2
                    AverbamentoSTR = "NP"
                Case 3
                    AverbamentoSTR = "A"
                Case 4
                    AverbamentoSTR = "NA"
                Case 5
                    AverbamentoSTR = "AE"

            End Select


            Dim HAbilnota10 As String = ""
            Dim HAbilnota11 As String = ""
            Dim HAbilnota12 As String = ""
            Dim HAbilnotaExame As String = ""
            Dim HAbilnotaFinal As String = ""

            Dim fkHabilitacao As Integer = 0
            ' Qualification grades are matched by comparing each grade's Fk_CodigoAlternativo with
            ' a subject id.
            If HabilitacaoSecundario IsNot Nothing Then
                fkHabilitacao = HabilitacaoSecundario.Pk_HabilitacoesSecundario
                Dim notasHabilitacao As List(Of HabilitacoesSecundarioNota) = New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, fkHabilitacao).Load().GetList()

                ' First attempt: a grade whose Fk_CodigoAlternativo equals the subject id itself.
                Dim HabilitacoesNotas As HabilitacoesSecundarioNota = notasHabilitacao.Find(Function(j) j.Fk_CodigoAlternativo = pkDisciplina)
                If HabilitacoesNotas IsNot Nothing Then
                    HAbilnota10 = HabilitacoesNotas.Nota10Ano
                    HAbilnota11 = HabilitacoesNotas.Nota11Ano
                    HAbilnota12 = HabilitacoesNotas.Nota12Ano
                    HAbilnotaExame = HabilitacoesNotas.NotaExame
                    HAbilnotaFinal = HabilitacoesNotas.NotaFinal
                Else
                    ' Fallback: look up the subject in CorrespondenciaDisciplinasSecundario and
                    ' retry with its mapped code. For example, subject 140 mapped to code 900
                    ' takes the grade row whose Fk_CodigoAlternativo is 900. If there is no
                    ' mapping or no matching grade, all five fields stay empty.
                    Dim mapCodigoDisciplina = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.CorrespondenciaDisciplinasSecundario.Schema).Where(DALENSINOBASICO.CorrespondenciaDisciplinasSecundario.Columns.Id_Disciplina_Secundario).IsEqualTo(pkDisciplina).ExecuteSingle(Of DALENSINOBASICO.CorrespondenciaDisciplinasSecundario)
                    If mapCodigoDisciplina IsNot Nothing Then
                        Dim pkDisciplinaCod As Integer = mapCodigoDisciplina.Id_Disciplina_Secundario_Codigo
                        Dim DisciplinaNot As HabilitacoesSecundarioNota = notasHabilitacao.Find(Function(j) j.Fk_CodigoAlternativo = pkDisciplinaCod)
                        If DisciplinaNot IsNot Nothing Then
                            HAbilnota10 = DisciplinaNot.Nota10Ano
                            HAbilnota11 = DisciplinaNot.Nota11Ano
                            HAbilnota12 = DisciplinaNot.Nota12Ano
                            HAbilnotaExame = DisciplinaNot.NotaExame
                            HAbilnotaFinal = DisciplinaNot.NotaFinal
                        End If
                    End If

                End If
            End If

            ' Line situation, with 1 as the fallback when the column is missing. It is resolved
            ' through the shared dictionary.
            Dim situacaonota = [Try](row, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, 1)
            Dim tuplaSituacaoRow As Tuple(Of String, String) = GetAbreviaturaEDescricaoSituacao(situacaonota, hashSituacoes)

            Dim excluir As Boolean = True
            Dim aceder As Boolean = False
            Dim pkTipoAvaliacao As Integer = [Try](row, "Fk_TipoAvaliacao", 0)
            ' Constructor order matters here. The line situation and the current situation are
            ' each passed as id, then Item2, then Item1 of their tuples. excluir starts True and
            ' aceder False for every regular line. Internal exam marks go in by position, and
            ' external ones are set afterwards as properties.
            Dim P As New DTOAlunoNotasFaltasDisciplina(pkDisciplina, grupoOpcao, tipoDisciplina, fkAluno, pkMatricula, pkLinhMatricula, _
                                                       excluir, matricula.AlunoPIEF, matricula.AlunoComNEE, matricula.Cei, matricula.CurriculoAlternativo, _
                                                       pkTipoAvaliacao, matricula.Fk_Nivel, _
                                                       situacaonota, _
                                                       tuplaSituacaoRow.Item2, tuplaSituacaoRow.Item1, _
                                                       pkAnoSituacaoAtual, _
                                                       tupleSituacaoAtual.Item2, tupleSituacaoAtual.Item1, notaE1F1, notaE2F1, aceder, matricula.AdmitidoExameCasosEspeciais)
            ' The display name set here includes any option-group suffix added above.
            P.NomeDisciplina = nomeDisciplina
            P.NotaCIF = CIF
            P.NotaFinal = notaFinal
            P.NotaCFD = CFD
            P.AverbamentoDisciplina = AverbamentoSTR
            P.ExameExterno1F = notaE1F1EXT
            P.ExameExterno2F = notaE2F1EXT
            P.HabilNota10 = HAbilnota10
            P.HabilNota11 = HAbilnota11
            P.HabilNota12 = HAbilnota12
            P.HabilNotaExame = HAbilnotaExame
            P.HabilNotaFinal = HAbilnotaFinal
            P.Turno = turno
            disciplinas.Add(P)
        Next

        Dim util2 As New GLOBAL_.UtilService

        ' Second pass: curriculum additions are appended after all regular lines, so they always
        ' come last in the returned list.
        For Each row As DataRow In tableAC.Rows
            Dim pkDisciplina As Integer = [Try](row, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)
            Dim situacao = [Try](row, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula, 1)
            Dim tupleSitucaoMatricula As Tuple(Of String, String) = GetAbreviaturaEDescricaoSituacao(situacao, hashSituacoes)
            Dim HAbilnota10 As String = ""
            Dim HAbilnota11 As String = ""
            Dim HAbilnota12 As String = ""
            Dim HAbilnotaExame As String = ""
            Dim HAbilnotaFinal As String = ""
            Dim fkHabilitacao As Integer = 0
            ' Same qualification lookup as the regular pass, but without the correspondence
            ' fallback. Only a direct Fk_CodigoAlternativo match fills the grades.
            If HabilitacaoSecundario IsNot Nothing Then
                fkHabilitacao = HabilitacaoSecundario.Pk_HabilitacoesSecundario
                Dim notasHabilitacao As List(Of HabilitacoesSecundarioNota) = New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, fkHabilitacao).Load().GetList()
                Dim HabilitacoesNotas As HabilitacoesSecundarioNota = notasHabilitacao.Find(Function(j) j.Fk_CodigoAlternativo = pkDisciplina)
                If HabilitacoesNotas IsNot Nothing Then
                    HAbilnota10 = HabilitacoesNotas.Nota10Ano
                    HAbilnota11 = HabilitacoesNotas.Nota11Ano
                    HAbilnota12 = HabilitacoesNotas.Nota12Ano
                    HAbilnotaExame = HabilitacoesNotas.NotaExame
                    HAbilnotaFinal = HabilitacoesNotas.NotaFinal
                End If
            End If

            ' The addition's Fk_Avaliacao uses the same 1–5 letter mapping as IDAval in the
            ' regular pass.
            Dim averbamentoAC As Integer = [Try](row, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Avaliacao, 0)
            Dim averbamentoACStr = ""
            Select Case averbamentoAC
                Case 1
                    averbamentoACStr = "P"
                Case 2
                    averbamentoACStr = "NP"
                Case 3
                    averbamentoACStr = "A"
                Case 4
                    averbamentoACStr = "NA"
                Case 5
                    averbamentoACStr = "AE"
            End Select

            Dim excluir As Boolean = True
            Dim aceder As Boolean = False
            ' Additions have no option group or subject type, so both are 0. The addition's own
            ' primary key takes the slot that Pk_LinhaMatricula fills in the regular pass, and
            ' both exam marks are empty strings.
            Dim a As New DTOAlunoNotasFaltasDisciplina([Try](row, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0), _
                                                       0, _
                                                       0, _
                                                       fkAluno, _
                                                       pkMatricula, _
                                                       [Try](row, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno, 0), excluir, matricula.AlunoPIEF, matricula.AlunoComNEE, _
                                                       matricula.Cei, matricula.CurriculoAlternativo, [Try](row, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_TipoAvaliacao, 0), matricula.Fk_Nivel, situacao, tupleSitucaoMatricula.Item2, tupleSitucaoMatricula.Item1, pkAnoSituacaoAtual, _
                                                       tupleSituacaoAtual.Item2, tupleSituacaoAtual.Item1, "", "", aceder, matricula.AdmitidoExameCasosEspeciais)
            ' AdicaoCurricular is True only on DTOs built in this loop. The turno is fixed at "1"
            ' because the addition query selects no shift column.
            a.AdicaoCurricular = True
            a.NomeDisciplina = [Try](row, DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
            a.AverbamentoDisciplina = averbamentoACStr
            a.Turno = "1"
            a.HabilNota10 = HAbilnota10
            a.HabilNota11 = HAbilnota11
            a.HabilNota12 = HAbilnota12
            a.HabilNotaExame = HAbilnotaExame
            a.HabilNotaFinal = HAbilnotaFinal
            disciplinas.Add(a)
        Next

        Return disciplinas
    End Function

    ''' <summary>
    ''' Builds one grouped row per subject line of the enrolment in the class, carrying the subject,
    ''' shift, option group, type, line situation and secondary grades. Every selected column is a
    ''' GroupBy aggregate, so the statement groups by all of them and rows repeated by the joins
    ''' collapse into one.
    ''' </summary>
    Private Shared Function Secundario_GetDatatableDisciplinasParaAvaliacoes(pkMatricula As Integer, pkTurma As Integer) As DataTable
        ' Inner joins require a shift, offer, matrix, distribution and subject for each line. The
        ' type-correspondence and grade tables are left-joined, so a line without grades or a type
        ' still appears, with null columns.
        Dim sql = DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, "Fk_Turma", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, "Fk_Matricula", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn, "Fk_SituacaoMatricula", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, "Fk_Curso", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.MatrizCurricular.OrdemColumn, "OrdemDisciplina", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn, "Fk_TipoDisciplina", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Nota_CifColumn, "CIF", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Nota_Ce_1_1Column, "Exam1Fase1", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatriculaNotasSecundario.NotaCFColumn, "Final", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Nota_CfdColumn, "CFD", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Nota_Ce_2Column, "Exam2Fase1", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Fk_AvaliacaoColumn, "IDAval", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Nota_CE1_ExternoColumn, "Exam1Fase1Externo", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Nota_CE2_ExternoColumn, "Exam2Fase1Externo", AggregateFunction.GroupBy),
                            New Aggregate(DALENSINOBASICO.DistribuicaoCurricular.Fk_TipoAvaliacaoColumn, "Fk_TipoAvaliacao", AggregateFunction.GroupBy)).From(DALENSINOBASICO.LinhaMatricula.Schema).
            InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
            LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
            InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
            LeftOuterJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn).
            LeftOuterJoin(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, DALENSINOBASICO.LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn)

        Dim query As String = sql.BuildSqlStatement()

        ' The filter is appended to the generated text as a HAVING clause on grouped columns, with
        ' @pkMatricula and @pkTurma bound as parameters. Lines whose situation is 5 are left out,
        ' and ordering by the matrix order fixes the subject order that GetDisciplinasSecundario
        ' returns.
        query = query & " HAVING " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 AND " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma  ORDER BY " & DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName

        Dim result As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, Parameter("pkMatricula", pkMatricula), New System.Data.SqlClient.SqlParameter() {Parameter("pkTurma", pkTurma)})

        ' UnNullify runs over the table, with an empty string as its argument, before the caller's
        ' [Try] reads see it.
        UnNullify(result, "")

        Return result
    End Function

    ''' <summary>
    ''' Returns the student's numbering from MatriculaSecundarioExtra for this class and enrolment,
    ''' or ordemAtual when there is none. For example, ordemAtual 12 with an extra row numbered 3
    ''' gives 3, and with no row it gives 12.
    ''' </summary>
    Private Shared Function GetOrdemTurmaExtraSecundario(pkTurma As Integer, pkMatricula As Integer, ordemAtual As Integer) As Integer
        Dim ordem = ordemAtual
        Dim numAlunoTurmaExtra As Integer? = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Numeracao).From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema).
                                                                   Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).
                                                                   And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                                                                   ExecuteScalar(Of Integer?)

        ' A missing row or a null Numeracao comes back without a value, which keeps the original
        ' order.
        If numAlunoTurmaExtra.HasValue Then
            ordem = numAlunoTurmaExtra.Value
        End If

        Return ordem
    End Function

    ''' <summary>
    ''' Lists one DTO per student line returned for the class, subject, shifts and option group,
    ''' filling in name, process number, situation date and class order. Student identity and
    ''' situation descriptions are loaded into dictionaries once, up front, from the distinct ids in
    ''' the table.
    ''' </summary>
    Private Shared Function GetAlunosIntercalar(pkTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As IEnumerable(Of Integer), pkGrupoOpcaoDisciplinar As Integer, idTipoDisciplina As Integer) As List(Of DTOAlunoNotasFaltasDisciplina)
        Dim result As New List(Of DTOAlunoNotasFaltasDisciplina)

        Dim dt As DataTable = Secundario_GetDatatableAlunosParaAvaliacoes(pkTurma, pkDisciplina, pksOfertaTurno, pkGrupoOpcaoDisciplinar)
        Dim hashAlunos = UtilService.DaIdentAlunos(Distinct(dt, "Fk_Aluno"))
        ' Both the line situation column and the current-year situation column feed the
        ' dictionary, since each row looks up both.
        Dim hashSituacoes As Dictionary(Of Integer, SituacaoMatricula) = UtilService.HashSituacao(Distinct(dt, "Fk_SituacaoMatricula").Concat(Distinct(dt, "Fk_SituacaoDaMatricula")))

        Dim serv As New ExamesService

        For Each r As DataRow In dt.Rows
            Dim numprocesso As Integer = 0
            Dim nome As String = ""

            Dim pkLinhaMatricula As Integer = [Try](r, "Pk_LinhaMatricula", 0)
            Dim pkAluno As Integer = [Try](r, "Fk_Aluno", 0)

            ' A student missing from the dictionary keeps process 0 and an empty name rather than
            ' failing.
            If hashAlunos.ContainsKey(pkAluno) Then
                With hashAlunos(pkAluno)
                    numprocesso = .NumeroProcesso
                    nome = .Nome
                End With
            End If

            Dim pkmatricula_ As Integer = [Try](r, "FK_Matricula", 0)

            Dim pkSituacaoAnoAtual As Integer = [Try](r, "Fk_SituacaoDaMatricula", 1)
            Dim tupleSituacaoAnoAtual As Tuple(Of String, String) = GetAbreviaturaEDescricaoSituacao(pkSituacaoAnoAtual, hashSituacoes)

            ' A current-year situation of 3 appends " (TR)" to the displayed name.
            If pkSituacaoAnoAtual = 3 Then
                nome = nome & " (TR)"
            End If


            Dim pkSituacaoMatricula As Integer = [Try](r, "Fk_SituacaoMatricula", 1)
            Dim tupleSituacao As Tuple(Of String, String) = GetAbreviaturaEDescricaoSituacao(pkSituacaoMatricula, hashSituacoes)
            ' The date shown is the situation date, except for line situation 1, which uses the
            ' enrolment date instead. A missing value falls back to 1 January 1900.
            Dim data As Date = [Try](Of Date)(r, "DataSituacao", New Date(1900, 1, 1))

            If pkSituacaoMatricula = 1 Then
                data = [Try](Of Date)(r, "DataMatricula", New Date(1900, 1, 1))
            End If

            Dim pkTurmaAux As Integer = [Try](r, "Pk_Turma", 0)
            Dim ordem As Integer = [Try](r, "NumeroOrdem", 0)

            ' When the row's own class differs from the requested one, the order comes from
            ' GetOrdemTurmaExtraSecundario. That keeps NumeroOrdem unless an extra numbering
            ' exists for pkTurma.
            If pkTurma <> pkTurmaAux Then
                ordem = GetOrdemTurmaExtraSecundario(pkTurma, pkmatricula_, ordem)
            End If

            Dim pkSituacaoMatriculaAnual As Integer = 5 '2014.03.17 sempre frequente
            ' Unlike GetDisciplinasSecundario, the per-student flags come from the row
            ' (TransitaAno, PIEF, NEE, CEI, CurriculoAlternativo). Both exam slots get empty
            ' strings, and the last two flags are False.
            Dim s As New DTOAlunoNotasFaltasDisciplina(pkDisciplina, pkGrupoOpcaoDisciplinar, idTipoDisciplina, [Try](r, "Fk_Aluno", 0), pkmatricula_, [Try](r, "Pk_LinhaMatricula", 0), _
                                                       [Try](r, "TransitaAno", False), [Try](r, "PIEF", False), [Try](r, "NEE", False), [Try](r, "CEI", False), [Try](r, "CurriculoAlternativo", False), pkSituacaoMatriculaAnual, [Try](r, "FK_Nivel", 0), _
                                                       pkSituacaoMatricula, tupleSituacao.Item2, tupleSituacao.Item1, pkSituacaoAnoAtual, tupleSituacaoAnoAtual.Item2, tupleSituacaoAnoAtual.Item1, _
                                                       "", "", False, False)
            ' The 1900 fallback year is what turns a missing date into an empty string. Any other
            ' date is formatted day-month-year with zero padding.
            s.Data = If(data.Year = 1900, "", data.To_ddmmyyyy_ZeroPadded)

            s.Ordem = ordem
            s.Processo = numprocesso
            s.Aluno = nome
            result.Add(s)

        Next

        Return result
    End Function

#End Region

#End Region
#End Region
End Class
End Namespace
