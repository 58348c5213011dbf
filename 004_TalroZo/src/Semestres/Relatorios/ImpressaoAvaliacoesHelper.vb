' Builds per-discipline grade summaries for one student enrolment in a period, and maps enrolment
' and curricular-offer pairs to grade-line keys. The first method combines several sources: the
' highest LinhaMatriculaNota key per discipline from the database, the student's whole and alínea
' assessments and descriptive assessments from the V3 API, and curriculum-addition records. For a
' period of 1, 2 or 3, the curriculum-addition fields overwrite the values taken from the API.
' Assessments are matched to disciplines by comparing serialized DTODisciplina JSON text, so both
' sides must serialize identically. The second method is a separate lookup that returns a
' dictionary.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Avaliacoes
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]
Imports ServiceStack.Text
Imports SubSonic

Namespace Semestres.Relatorios


    Public Class ImpressaoAvaliacoesHelper

        ''' <summary>
        ''' Returns one DTO per entry of disciplinas, in the same order. A null period returns an
        ''' empty list before any query runs.
        ''' </summary>
        Public Shared Function DaNotasAlineasSinteseDoAlunoEDisciplinas(ByVal pkTurma As Integer, ByVal pkMatricula As Integer, pkAluno As Integer, ByVal disciplinas As List(Of DTODisciplina),
                                                                       ByVal periodo As IdentOrmModel.OrganizacaoPeriodo, excluiNF As Boolean) As List(Of DALDTOs.DTONotaAlineaSinteseAlunoDisciplina)



            Dim r As New List(Of DALDTOs.DTONotaAlineaSinteseAlunoDisciplina)
            If periodo Is Nothing Then
                Return r
            End If

            '---------------------------------------------------------------------------------------------
            'Vamos ver se existe Disciplina HERANÇA

            Dim qDiscsEquiv As SqlQuery = DALENSINOBASICO.DB.Select(New Aggregate(LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn, "Pk_LinhaMatriculaNota", AggregateFunction.Max),
                                                                    New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", AggregateFunction.GroupBy),
                                                                    SubsonicExtensions.Group(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "FK_GrupoOpcaoDisciplinar"),
                                                                    SubsonicExtensions.Group(CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn, "Fk_TipoDisciplina")).
                From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
                Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(MatrizCurricular.Columns.Fk_Disciplina).In(disciplinas.Select(Function(x) x.IdDisciplina)).
                And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)



            ' The grouped query returns the maximum LinhaMatriculaNota key for each discipline,
            ' option group and type combination of this matricula in this turma. The left joins
            ' keep combinations that have no grade line or no secondary type.
            If excluiNF Then
                ' When excluiNF is set, lines whose enrolment situation is 5 are dropped before
                ' grouping, so their grade lines cannot become the parent key.
                qDiscsEquiv.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
            End If


            ' The column aliases given in the query are the names that the per-discipline Select
            ' filter and row.Try rely on inside the loop.
            Dim dtDisciplinasHerancaPai As DataTable = qDiscsEquiv.ExecuteDataSet().Tables(0)
            dtDisciplinasHerancaPai.UnNullify()

            '----------------------------------------------------------------------------------------------

            Dim t As Turma = New Turma(pkTurma)


            'Obter TODAS  as avaliações do Periodo

            Dim apiA As New MilaLia.Avaliacoes.V3.API("", AppItem.Alunos)
            ' Only whole-grade and alínea entries are requested. Both kinds come back in one list
            ' and are told apart by Actividade.
            Dim TiposDeAvaliacao As List(Of String) = {TiposDeAvaliacaoAPI.Avaliacao.ToString, TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString}.ToList
            Dim avsTurma As List(Of MilaLia.Avaliacoes.V3.Avaliacao) = apiA.ListarAvaliacoesDoAlunoTurmaMomentosAtividades(pkTurma.ToString, pkAluno.ToString, {periodo.Id.ToString}.ToList, TiposDeAvaliacao).ToList
            ' Entries with no matricula apply to any enrolment of the student. Entries tied to a
            ' different matricula are discarded.
            Dim avsTurmaDest = avsTurma.Where(Function(x) String.IsNullOrWhiteSpace(x.Matricula) OrElse x.Matricula = pkMatricula.ToString).ToList


            ' Fetched once for all disciplines and filtered per discipline inside the loop.
            Dim adCols As AdicaoCurriculoAlunoCollection = DALENSINOBASICO.DB.Select().From(AdicaoCurriculoAluno.Schema).
                Where(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(disciplinas.Select(Function(x) x.IdDisciplina)).
                And(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteAsCollection(Of AdicaoCurriculoAlunoCollection)()


            ' For alínea entries, NotaValor holds the alínea id, and non-numeric values become 0.
            ' The ids are resolved in one batch into alinersDic, which the loop then indexes
            ' directly.
            Dim nsListAlineas As IEnumerable(Of Integer) = avsTurmaDest.FindAll(Function(x) x.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString).Select(Function(x) If(IsNumeric(x.NotaValor), CInt(x.NotaValor), 0))
            Dim alinersDic As Dictionary(Of Integer, TabelaAvaliacaoAlinea) = EnsinoBasico.UtilService.HashAvaliacaoAlineas(nsListAlineas)

            ' Loaded once; its AlunoComEnsinoArticulado flag and Fk_Turma are used for every
            ' discipline.
            Dim alunoArticulado As New Matricula(pkMatricula)
            For Each disc As DTODisciplina In disciplinas

                Dim idDisciplina As Integer = disc.IdDisciplina
                ' Rebuilt from only the three ids, so its JSON text can be compared verbatim with
                ' the Disciplina string on each assessment.
                Dim discJson As String = New DTODisciplina(disc.IdDisciplina, disc.IdGrupo, disc.IdTipo).ToJson

                Dim av As MilaLia.Avaliacoes.V3.Avaliacao = avsTurmaDest.FirstOrDefault(
                     Function(x)
                         Return x.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString AndAlso x.Disciplina = discJson
                     End Function)

                ' For articulated students the first match is replaced by the last entry whose
                ' deserialized discipline satisfies IsEqual on id and group. If no entry matches,
                ' av becomes Nothing even when the first search found one.
                If (alunoArticulado.AlunoComEnsinoArticulado) Then
                    'buscar a última avaliação da disciplina, pois a que interessa é do ensino articulado... que é o último (musica)
                    av = avsTurmaDest.LastOrDefault(Function(x) x.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString AndAlso ServiceStack.StringExtensions.FromJson(Of DTODisciplina)(x.Disciplina).IsEqual(disc.IdDisciplina, disc.IdGrupo))
                End If

                Dim avA As MilaLia.Avaliacoes.V3.Avaliacao = avsTurmaDest.FirstOrDefault(
                     Function(x)
                         Return x.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString AndAlso x.Disciplina = discJson
                     End Function)


                ' Descriptive assessments are queried with the turma of the matricula rather than
                ' pkTurma, and with the school year of pkTurma.
                Dim avsDs As List(Of MilaLia.Avaliacoes.V3.AvaliacaoDescritiva) = apiA.ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(alunoArticulado.Fk_Turma.ToString, pkAluno.ToString, discJson, {periodo.Id.ToString}.ToList, t.AnoLectivo, 2.ToString).ToList

                Dim avD As AvaliacaoDescritiva = avsDs.FirstOrDefault(Function(x) x.Matricula = pkMatricula.ToString)
                ' Prefers the entry for this matricula and otherwise falls back to the first one
                ' returned.
                If avD Is Nothing Then avD = avsDs.FirstOrDefault

                ' Example: discipline 12, group 0, type 3 gives "Fk_Disciplina = 12 AND
                ' FK_GrupoOpcaoDisciplinar = 0 AND Fk_TipoDisciplina = 3". With no matching row,
                ' the parent key stays 0.
                Dim filter = "Fk_Disciplina = " & disc.IdDisciplina & " AND FK_GrupoOpcaoDisciplinar = " & disc.IdGrupo & " AND Fk_TipoDisciplina = " & disc.IdTipo
                Dim row As DataRow = dtDisciplinasHerancaPai.Select(filter).FirstOrDefault
                Dim pkLineaMatriculaNotaPai As Integer = 0

                If row IsNot Nothing Then
                    pkLineaMatriculaNotaPai = row.Try("Pk_LinhaMatriculaNota", 0)
                End If


                Dim valor As String = ""
                Dim descr As String = ""
                Dim sDescr As String = ""
                Dim positiva As Boolean = False
                Dim idAlinea As Integer = 0
                Dim temAvaliacao As Boolean = False

                If av IsNot Nothing Then
                    valor = av.NotaValor
                    descr = av.NotaDescricao
                    positiva = av.NotaPositiva
                    sDescr = av.NotaFantasia
                End If

                ' temAvaliacao marks a non-empty direct grade. A direct assessment with an empty
                ' NotaValor still supplies descr, positiva and sDescr.
                If valor <> "" Then
                    temAvaliacao = True
                End If


                If avA IsNot Nothing Then
                    idAlinea = EnsinoBasico.UtilService.CInteger(avA.NotaValor)
                    ' The alínea replaces value and description only when the direct grade is
                    ' empty, yet idAlinea still reaches the DTO either way. For example, valor "4"
                    ' with alínea 7 yields valor "4" and idAlinea 7, and positiva keeps the direct
                    ' assessment's flag.
                    If idAlinea > 0 AndAlso Not temAvaliacao Then

                        Dim tal As TabelaAvaliacaoAlinea = alinersDic(idAlinea)
                        valor = tal.Valor
                        descr = tal.Descricao
                    End If
                End If

                Dim observacao As String = ""
                If avD IsNot Nothing Then
                    observacao = avD.Descricao
                End If

                ' Each matching curriculum addition overwrites value, description, positivity and
                ' alínea with its fields for the period, and with several records the last one
                ' wins. A PeriodoClassico outside 1 to 3 leaves the earlier values in place, and
                ' the check below then runs on them again.
                For Each aC As AdicaoCurriculoAluno In adCols.Where(Function(x) x.Fk_Disciplina = idDisciplina)
                    Select Case periodo.PeriodoClassico
                        Case 1
                            valor = aC.Nota1PIntercalar
                            descr = aC.Nota1PIntercalarDescricao
                            positiva = aC.Nota1PIntercalarPositiva
                            idAlinea = aC.Fk_Alinea1PeriodoIntercalar
                        Case 2
                            valor = aC.Nota2PIntercalar
                            descr = aC.Nota2PIntercalarDescricao
                            positiva = aC.Nota2PIntercalarPositiva
                            idAlinea = aC.Fk_Alinea2PeriodoIntercalar
                        Case 3
                            valor = aC.Nota3PIntercalar
                            descr = aC.Nota3PIntercalarDescricao
                            positiva = aC.Nota3PIntercalarPositiva
                            idAlinea = aC.Fk_Alinea3PeriodoIntercalar
                    End Select

                    ' Example: in period 2, with Nota2PIntercalar empty and
                    ' Fk_Alinea2PeriodoIntercalar 7, value and description come from alínea 7.
                    ' temAvaliacao keeps its earlier state, because it can be set here but is
                    ' never cleared.
                    If valor <> "" Then
                        temAvaliacao = True
                    Else
                        If idAlinea <> 0 Then
                            Dim tal As TabelaAvaliacaoAlinea = alinersDic(idAlinea)
                            valor = tal.Valor
                            descr = tal.Descricao
                        End If
                    End If
                Next

                ' NotaFantasia comes only from the direct assessment, never from alíneas or
                ' curriculum additions.
                Dim dto As New DALDTOs.DTONotaAlineaSinteseAlunoDisciplina(disc.IdDisciplina, idAlinea, valor, descr, temAvaliacao, observacao, pkLineaMatriculaNotaPai, False, disc.IdGrupo, positiva)
                dto.NotaFantasia = sDescr
                r.Add(dto)
            Next

            Return r

        End Function

        ''' <summary>
        ''' Maps keys of the form "matricula#oferta", such as "123#45", to the LinhaMatriculaNota
        ''' key for that enrolment and curricular offer.
        ''' </summary>
        Public Shared Function GetPksLinhaMatriculaNota(ByVal idsMatriculas As IEnumerable(Of Integer), ByVal idsOfertasCurricular As IEnumerable(Of Integer)) As Dictionary(Of String, Integer)
            Dim d As New Dictionary(Of String, Integer)

            ' The inner join on LinhaMatriculaNota keeps only lines that have a grade row. A pair
            ' without one has no key in the result rather than a value of 0.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota,
                                            LinhaMatricula.Columns.Fk_Matricula + " Fk_Matricula",
                                            OfertaTurno.Columns.Fk_OfertaCurricular + " Fk_OfertaCurricular").
                From(LinhaMatricula.Schema).
                InnerJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(idsOfertasCurricular).
                And(LinhaMatricula.Columns.Fk_Matricula).In(idsMatriculas).
                ExecuteDataSet().Tables(0)

            For Each row As DataRow In dt.Rows
                ' Reads the aliased columns from the select list, defaulting to 0, so the key
                ' format matches what callers build from the same two ids.
                Dim key As String = row.Try("Fk_Matricula", 0) & "#" & row.Try("Fk_OfertaCurricular", 0)
                Dim pkLMN As Integer = row.Try(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0)
                ' Setting through the indexer lets a later row overwrite an earlier one with the
                ' same key instead of throwing, so with several grade lines the last row returned
                ' wins.
                d(key) = pkLMN
            Next

            Return d
        End Function
    End Class

End Namespace
