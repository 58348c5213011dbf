Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports DAL = BriteRix.DAL
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.DataWareHouse
Imports TalroZo.LoaderHelperDataStructs
Imports TalroZo.Semestres
Imports ServiceStack.Text

Namespace DataWareHouseV2
    Partial Public Class DataWareHouseLoaderV2

        ''' <summary>
        ''' Returns the secondary grades per enrolment id: one Notas per enrolment line found.
        ''' Enrolments with no grade record are absent, because LinhaMatriculaNota is an inner join.
        ''' </summary>
        Private Function DaNotasSecundario() As Dictionary(Of Integer, List(Of Notas))

            Dim util As New GLOBAL_.UtilService
            ' Result map keyed by the PK_Matricula alias of the query, which is the enrolment id
            ' of each line. An enrolment has one row per subject line, so its list grows by one
            ' Notas per row across the row loop.
            Dim notasf As New Dictionary(Of Integer, List(Of Notas))


            ' PK_Matriculas is walked as a sequence of batches, and each batch pkSmat becomes one
            ' IN list through BuildIN. The query, the matrix types, the evaluations and their
            ' lookup are all rebuilt per batch, so nothing from one batch is reused in the next;
            ' only notasf accumulates across batches.
            For Each pkSmat In Me.PK_Matriculas

                ' The aliases given here (FK_Aluno, PK_Matricula, PK_Disciplina, Ordem, PK_Matriz,
                ' Alinea1..3, Nota1..3, Nota1Positiva..3, CFD, Nota_Ce_1_1, Nota_Ce_2, Cif) are
                ' the names the rows are read back with through Distinct and row.Try below, so
                ' renaming an alias means changing every read of it. The last join is a left join,
                ' so a grade line without a secondary record still appears, with CFD, the exam
                ' grades and Cif turned into 0 by isnull. The period grades default to the string
                ' '0', while flags and alíneas default to the number 0.
                Dim q As String = DALENSINOBASICO.DB.Select(
                                   DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & "   FK_Aluno ",
                                   DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & "   PK_Matricula ",
                                   DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & "   PK_Disciplina ",
                                   DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName & " Ordem ",
                                   DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " Fk_Turma",
                                   DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & "   Fk_GrupoOpcaoDisciplinar ",
                                   DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " PK_Matriz",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & ", 0) Alinea1 ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & ", 0) Alinea2 ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & ", 0) Alinea3 ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & ", '0') Nota1 ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & ", '0') Nota2 ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & ", '0') Nota3 ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva & ", 0) Nota1Positiva ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva & ", 0) Nota2Positiva ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva & ", 0) Nota3Positiva ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Cfd & ", 0)  CFD ",
                           " isnull(" & DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1 & ", 0) Nota_Ce_1_1 ",
                                   " isnull( " & DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2 & ", 0) Nota_Ce_2 ",
                                   " isnull(" & DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Cif & ", 0) Cif "
                                           ).From(DALENSINOBASICO.Matricula.Schema).BuildSqlStatement _
                                       & " inner join " & DALENSINOBASICO.Tables.LinhaMatricula _
                                       & " on " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName _
                                       & " = " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName _
                                       & " inner join " & DALENSINOBASICO.Tables.OfertaTurno _
                                       & " on " & DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName _
                                       & " = " & DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName _
                                       & " inner join " & DALENSINOBASICO.Tables.OfertaCurricular _
                                       & " on " & DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName _
                                       & "  = " & DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName _
                                       & " inner join " & DALENSINOBASICO.Tables.MatrizCurricular _
                                       & " on " & DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName _
                                       & " = " & DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName _
                                       & " inner join " & DALENSINOBASICO.Tables.LinhaMatriculaNota _
                                       & " on " & DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn.QualifiedName _
                                       & " = " & DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName _
                                       & " left join " & DALENSINOBASICO.Tables.LinhaMatriculaNotasSecundario _
                                       & " on " & DALENSINOBASICO.LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn.QualifiedName _
                                       & " = " & DALENSINOBASICO.LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn.QualifiedName _
                                       & " where " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " in " & GLOBAL_.UtilService.BuildIN(pkSmat, "")

                ' One round trip per batch on the Basico connection. Each row of t is one
                ' enrolment line that has a grade record.
                Dim t = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, q, SQL.EmptyParam)
                ' The list holds distinct PK_Matriz values, that is, curriculum matrix ids, and is
                ' used only to build the IN list of the next query.
                Dim turmas As List(Of Integer) = t.Distinct("PK_Matriz")
                ' BuildIN-free CSV below needs at least one matrix id, because "in ()" would not
                ' be valid SQL. Such a batch is skipped and the next one is read.
                If Not turmas.Any Then
                    Continue For
                End If
                ' Read from the Secundario database, not the Basico one used above. The resulting
                ' map gives, per matrix id, the discipline type. A matrix missing from the
                ' correspondence table has no entry and later gets type 0. The type is used only
                ' inside the JSON discipline key of the semester path, so the database path never
                ' depends on it.
                Dim matrizTipos = SQL.Q(
                    BdItem.Secundario,
                    "select distinct fk_matrizcurricular, fk_tipodisciplina from " & "C_CorrespondenciaTipoDisciplinasSecundario " & "where fk_matrizcurricular in (" & turmas.ToCsv & ")",
                    SQL.EmptyParam
                ).ToDictionary(Of Integer, Integer)("fk_matrizcurricular", "fk_tipodisciplina")

                ' The ids are passed as strings, which are the aids format the evaluations API
                ' takes. Only students present in this batch are requested.
                Dim aids As List(Of String) = t.Distinct("FK_Aluno").Select(Function(x) x.ToString).ToList
                ' Starting empty means that for schools without semesters no API call is made and
                ' the lookup built below is empty.
                Dim avaliacoes As New List(Of MilaLia.Avaliacoes.V3.Avaliacao)
                ' Per-batch map from class id to its ordered principal moments. Only classes
                ' placed here take the evaluation path in the row loop.
                Dim turmasMomentosValidos As New Dictionary(Of Integer, List(Of OrganizacaoPeriodo))
                If escolaUsaSemestres Then
                    ' A new API client is created for every batch, and only when the school uses
                    ' semesters.
                    Dim api As New MilaLia.Avaliacoes.V3.API("DWH", AppItem.Services)
                    ' Evaluations are fetched for the whole year, for both plain and alínea
                    ' evaluation types. The type name is the last segment of the lookup key.
                    avaliacoes = api.ListarTodasAsAvaliacoes(Year,
                                                             tiposDeAvaliacao:=New List(Of String) From {
                                                                                                            TiposDeAvaliacaoAPI.Avaliacao.ToString,
                                                                                                            TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString},
                                                             aids:=aids).ToList

                    ' Classes whose configuration has no principal moments are left out of the
                    ' map, so their rows take the database branch below.
                    For Each _fk_turma In t.Distinct(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma)
                        ' Each distinct class of the batch is configured once, not once per row,
                        ' and the moments keep the order in which the configuration returns them.
                        Dim momentosValidos = _dadosExtraLoader.GetConfigTurma(_fk_turma).MomentosPrincipais
                        If momentosValidos.Any Then
                            turmasMomentosValidos(_fk_turma) = momentosValidos
                        End If
                    Next
                End If


                ' The key is Turma::Aluno::Momento::Disciplina::Actividade, built from the values
                ' of each evaluation. For example, class 78, student 5012, moment 3, discipline
                ' JSON J and type Avaliacao give "78::5012::3::J::Avaliacao". Matching below is
                ' plain string equality, so every segment must render exactly as the keys built in
                ' the row loop. A lookup may hold several evaluations per key, and indexing it
                ' with an absent key yields an empty sequence rather than an error.
                Dim aval_j As ILookup(Of String, MilaLia.Avaliacoes.V3.Avaliacao) = avaliacoes.ToLookup(Function(x) String.Join("::", x.Turma, x.Aluno, x.Momento, x.Disciplina, x.Actividade))

                ' Each row yields at most one Notas, appended to the list of its enrolment.
                For Each row As DataRow In t.Rows

                    Dim _fk_turma = row.Try(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma, 0)
                    Dim _aluno_fk_aluno = row.Try("FK_Aluno", 0)
                    Dim _fk_matricula = row.Try("PK_Matricula", 0)
                    ' The higher of the two exam grades is used. The query turns NULL into 0, so a
                    ' missing exam never beats a recorded one.
                    Dim _nota_ce = Math.Max(row.Try(Of Double)("Nota_Ce_2", 0), row.Try(Of Double)("Nota_Ce_1_1", 0))
                    ' Subject, option group, matrix id and the matrix type together describe the
                    ' discipline, whether it is matched through the API keys or passed directly to
                    ' the database-path constructor.
                    Dim disciplina_pkdisciplina = row.Try("PK_Disciplina", 0)
                    Dim fkgrupoopcao = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
                    Dim matriz_pkm = row.Try("PK_Matriz", 0)
                    ' A matrix absent from matrizTipos gets type 0, as Try returns its default for
                    ' a missing key.
                    Dim tipoDisciplina = matrizTipos.Try(matriz_pkm, 0)

                    ' This path is used only when the school works in semesters and the class has
                    ' principal moments configured. Every other row falls back to the per-period
                    ' columns read from the database.
                    If escolaUsaSemestres AndAlso turmasMomentosValidos.ContainsKey(_fk_turma) Then
                        Dim momentosValidos As List(Of OrganizacaoPeriodo) = turmasMomentosValidos(_fk_turma)
                        ' The DTO built from subject, option group and type is serialised with
                        ' ServiceStack.Text. That JSON string is the Disciplina segment of the
                        ' key, so anything that changes what DTODisciplina serialises stops every
                        ' evaluation from matching.
                        Dim dTODisciplina As New DTODisciplina(disciplina_pkdisciplina, fkgrupoopcao, tipoDisciplina)
                        Dim _json = dTODisciplina.ToJson


                        Dim l_notasNomCompleto As New List(Of String)
                        Dim l_notasApriorOrNot As New List(Of Boolean)
                        Dim l_notasAntropometricas As New List(Of String)
                        ' The lists get one entry per moment, in the order of momentosValidos, so
                        ' index i always refers to moment i. A missing evaluation adds "" and
                        ' False instead of skipping, which keeps the positions aligned for the
                        ' constructors below.
                        For Each _momento In momentosValidos

                            ' The moment id as text is the Momento segment of the key.
                            Dim _cle = _momento.Id.ToString()
                            Dim rootAvaliacao = String.Join("::", _fk_turma.ToString,
                                                        _aluno_fk_aluno.ToString,
                                                        _cle, _json)
                            ' The two keys share turma, aluno, moment and discipline and differ
                            ' only in their last segment. This lets one moment carry both a plain
                            ' grade and an alínea value.
                            Dim keyAvaliacao = String.Join("::", rootAvaliacao, TiposDeAvaliacaoAPI.Avaliacao.ToString)
                            Dim keyAvaliacaoAlinea = String.Join("::", rootAvaliacao, TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString)

                            ' When several evaluations share a key, the first in API order is
                            ' taken. If none matches, the result is Nothing.
                            Dim _avaliacao As MilaLia.Avaliacoes.V3.Avaliacao = aval_j(keyAvaliacao).FirstOrDefault
                            Dim _avaliacao_alinea As MilaLia.Avaliacoes.V3.Avaliacao = aval_j(keyAvaliacaoAlinea).FirstOrDefault

                            If (Not _avaliacao Is Nothing) Then
                                ' The grade value and its positive flag come from the same
                                ' evaluation, so they always describe the same record.
                                l_notasNomCompleto.Add(_avaliacao.NotaValor)
                                l_notasApriorOrNot.Add(_avaliacao.NotaPositiva)
                            Else
                                l_notasNomCompleto.Add("")
                                l_notasApriorOrNot.Add(False)
                            End If

                            If (Not _avaliacao_alinea Is Nothing) Then
                                ' In this path the alínea slot takes the evaluation value as
                                ' returned. The database path below instead translates alínea ids
                                ' through the mapper.
                                l_notasAntropometricas.Add(_avaliacao_alinea.NotaValor)
                            Else
                                l_notasAntropometricas.Add("")
                            End If
                        Next

                        ' The list is created before the moment count is checked. An enrolment
                        ' whose rows all fall into an unsupported count therefore ends up with an
                        ' empty list rather than no entry.
                        If Not notasf.ContainsKey(_fk_matricula) Then
                            notasf(_fk_matricula) = New List(Of Notas)
                        End If

                        ' The constructor overload follows the number of moments. For example, two
                        ' moments use grades and alíneas at indexes 0 and 1, and four moments use
                        ' indexes 0 to 3. Across all three overloads, the exam grade, Cif, CFD and
                        ' Ordem still come from the database row; only the per-moment values come
                        ' from the API.
                        Dim n As Notas = Nothing
                        If momentosValidos.Count = 3 Then
                            n = New Notas(_fk_matricula, disciplina_pkdisciplina, l_notasNomCompleto(0), l_notasApriorOrNot(0), l_notasNomCompleto(1), l_notasApriorOrNot(1), l_notasNomCompleto(2), l_notasApriorOrNot(2), _nota_ce, l_notasAntropometricas(0), l_notasAntropometricas(1), l_notasAntropometricas(2), row.Try("Cif"), row.Try("CFD"), fkgrupoopcao, row.Try("Ordem", 0), EscalaAvaliacao.Secundario, _fk_turma)
                        End If

                        If momentosValidos.Count = 2 Then
                            n = New Notas(_fk_matricula, disciplina_pkdisciplina, l_notasNomCompleto(0), l_notasApriorOrNot(0), l_notasNomCompleto(1), l_notasApriorOrNot(1), _nota_ce, l_notasAntropometricas(0), l_notasAntropometricas(1), row.Try("Cif"), row.Try("CFD"), fkgrupoopcao, row.Try("Ordem", 0), EscalaAvaliacao.Secundario, _fk_turma)
                        End If

                        If momentosValidos.Count = 4 Then
                            n = New Notas(_fk_matricula, disciplina_pkdisciplina, l_notasNomCompleto(0), l_notasApriorOrNot(0), l_notasNomCompleto(1), l_notasApriorOrNot(1), l_notasNomCompleto(2), l_notasApriorOrNot(2), l_notasNomCompleto(3), l_notasApriorOrNot(3), _nota_ce, l_notasAntropometricas(0), l_notasAntropometricas(1), l_notasAntropometricas(2), l_notasAntropometricas(3), row.Try("Cif"), row.Try("CFD"), fkgrupoopcao, row.Try("Ordem", 0), EscalaAvaliacao.Secundario, _fk_turma)
                        End If

                        ' A moment count other than 2, 3 or 4 leaves n as Nothing, and the row is
                        ' dropped. Continue For moves on to the next row, not the next batch.
                        If IsNothing(n) Then Continue For

                        n.PK_Turma = _fk_turma
                        notasf(_fk_matricula).Add(n)
                    Else

                        ' The query already replaces NULL grades with '0' and NULL positive flags
                        ' and alíneas with 0. The defaults passed here apply only to values the
                        ' query did not normalise.
                        Dim notaNomCompleto_1 = row.Try("Nota1")
                        ' Unlike the flags below, the grades are read without an explicit default.
                        Dim notaNomCompleto_2 = row.Try("Nota2")
                        Dim notaNomCompleto_3 = row.Try("Nota3")
                        Dim notaNomApriorOrNot_1 = row.Try(Of Boolean)("Nota1Positiva", False)
                        Dim notaNomApriorOrNot_2 = row.Try(Of Boolean)("Nota2Positiva", False)
                        Dim notaNomApriorOrNot_3 = row.Try(Of Boolean)("Nota3Positiva", False)
                        ' Alínea ids from the database are translated through the mapper for the
                        ' loaded year.
                        Dim alinea_1 = _mapper.GetAlinea(row.Try("Alinea1", 0), Me.Year)
                        Dim alinea_2 = _mapper.GetAlinea(row.Try("Alinea2", 0), Me.Year)
                        Dim alinea_3 = _mapper.GetAlinea(row.Try("Alinea3", 0), Me.Year)

                        ' The list for the enrolment is created on its first row. Later rows for
                        ' other subjects are appended to it.
                        If Not notasf.ContainsKey(_fk_matricula) Then
                            notasf(_fk_matricula) = New List(Of Notas)
                        End If

                        ' This path always uses the three-period overload, whatever the school's
                        ' organisation. The enrolment, subject and option group are read again
                        ' from the row, and they give the same values as the variables above.
                        Dim item = New Notas(row.Try("PK_Matricula", 0),
                                             row.Try("PK_Disciplina", 0),
                                             notaNomCompleto_1,
                                             notaNomApriorOrNot_1,
                                             notaNomCompleto_2,
                                             notaNomApriorOrNot_2,
                                             notaNomCompleto_3,
                                             notaNomApriorOrNot_3,
                                             _nota_ce,
                                             alinea_1,
                                             alinea_2,
                                             alinea_3,
                                             row.Try("Cif"),
                                             row.Try("CFD"),
                                             row.Try("Fk_GrupoOpcaoDisciplinar", 0),
                                             row.Try("Ordem", 0),
                                             EscalaAvaliacao.Secundario,
                                             _fk_turma)

                        item.PK_Turma = _fk_turma
                        notasf(_fk_matricula).Add(item)
                    End If

                Next

            Next

            ' Enrolments of a batch whose query returned no rows, or whose batch was skipped, have
            ' no key in the result.
            Return notasf
        End Function

        ''' <summary>
        ''' Returns the vocational final classifications per enrolment id, read from the vocational
        ''' database.
        ''' </summary>
        Private Function DaNotasProfissional() As Dictionary(Of Integer, List(Of Notas))

            Dim util As New GLOBAL_.UtilService
            ' Map keyed by enrolment id. It is filled only when a vocational batch list exists and
            ' haveProfissional is set.
            Dim notasf As New Dictionary(Of Integer, List(Of Notas))
            ' A missing batch list and haveProfissional = False both give an empty dictionary, so
            ' callers never receive Nothing.
            If PK_MatriculasProfissional Is Nothing Then
                Return New Dictionary(Of Integer, List(Of Notas))
            End If

            If Not haveProfissional Then
                Return notasf
            End If

            ' Each batch of vocational enrolment ids gives one query, with its ids inlined through
            ' BuildIN.
            For Each pkSmat In Me.PK_MatriculasProfissional
                ' Vocational schema: the matrix is reached through DistribuicaoCurricular instead
                ' of directly from OfertaCurricular. No grade table is joined, so every enrolment
                ' line comes back with LinhaMatricula.ClassificacaoFinal as Nota, whether or not
                ' it is set.
                Dim str_q = (DAL.DB.Select(DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & "   PK_Matricula ",
                                 DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & "   PK_Disciplina ",
                                     DAL.MatrizCurricular.OrdemColumn.QualifiedName & " Ordem ",
                                    DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & "   Fk_GrupoOpcaoDisciplinar , " &
                                    DAL.LinhaMatricula.ClassificacaoFinalColumn.QualifiedName & "   Nota "
                                   ).From(DAL.Matricula.Schema).BuildSqlStatement _
                                    & " inner join " & DAL.Tables.LinhaMatricula _
                                    & " on " & DAL.Matricula.Pk_MatriculaColumn.QualifiedName _
                                    & " = " & DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName _
                                    & " inner join " & DAL.Tables.OfertaTurno _
                                    & " on " & DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName _
                                    & " = " & DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName _
                                    & " inner join " & DAL.Tables.OfertaCurricular _
                                    & " on " & DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName _
                                    & "  = " & DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName _
                                    & " inner join " & DAL.Tables.DistribuicaoCurricular _
                                    & " on " & DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName _
                                    & "  = " & DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName _
                                    & " inner join " & DAL.Tables.MatrizCurricular _
                                    & " on " & DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName _
                                    & " = " & DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName _
                                    & " where " & DAL.Matricula.Columns.Pk_Matricula & " in " & GLOBAL_.UtilService.BuildIN(pkSmat, "")
                                    )
                ' Runs on the Profissional database, separate from the Basico connection used for
                ' secondary grades.
                Dim t = SQL.Q(BdItem.Profissional, str_q, SQL.EmptyParam)

                For Each row As DataRow In t.Rows

                    Dim aluno_pkm = row.Try("PK_Matricula", 0)

                    ' One enrolment collects one Notas per subject line.
                    If Not notasf.ContainsKey(aluno_pkm) Then
                        notasf(aluno_pkm) = New List(Of Notas)
                    End If
                    ' The vocational final classification ("Nota") fills two positions in the
                    ' grade record. The remaining grade and alínea slots are empty strings, the
                    ' positive flags are False, the scale is Nenhum and the class is 0, since the
                    ' query reads no class.
                    notasf(aluno_pkm).Add(New Notas(row.Try("PK_Matricula", 0),
                                                    row.Try("PK_Disciplina", 0),
                                                    "",
                                                    False,
                                                    "",
                                                    False,
                                                    row.Try(Of String)("Nota", ""),
                                                    False,
                                                    "",
                                                    "",
                                                    "",
                                                    "",
                                                    row.Try(Of String)("Nota", ""),
                                                    "",
                                                    row.Try("Fk_GrupoOpcaoDisciplinar", 0),
                                                    row.Try("Ordem", 0),
                                                    EscalaAvaliacao.Nenhum,
                                                    0))


                Next

            Next
            ' Enrolments of a batch that returned no rows have no key in the result.
            Return notasf
        End Function

        ''' <summary>
        ''' Absences are grouped under the key "matricula#disciplina#turma". For example, enrolment
        ''' 1200, subject 45 and class 78 give "1200#45#78". Only PK_Matriculas is read, so
        ''' vocational enrolments never get absences here.
        ''' </summary>
        Private Function DaFaltas() As Dictionary(Of String, List(Of LoaderHelperDataStructs.Faltas))
            ' Keys follow the matricula#disciplina#turma pattern. An enrolment with absences in
            ' several subjects or classes spreads over several keys.
            Dim ret = New Dictionary(Of String, List(Of LoaderHelperDataStructs.Faltas))
            ' With absence loading off, an empty dictionary is returned and no database is
            ' queried.
            If Not carregaFaltas Then
                Return ret
            End If
            Dim AnoLectivoService As New EnsinoBasico.AnoLectivoService

            ' The range runs from the first date of the first semester to the second date of the
            ' second semester. It therefore covers the whole school year even for schools without
            ' semesters.
            Dim datas = AnoLectivoService.DaDatasPeriodoAnoLectivo(GLOBAL_.TipoPeriodoLetivo.PrimeiroSemestre, Me.Year, False)
            ' Only index 0 of the first semester and index 1 of the second are used, as the start
            ' and end of the range.
            Dim datas2 = AnoLectivoService.DaDatasPeriodoAnoLectivo(GLOBAL_.TipoPeriodoLetivo.SegundoSemestre, Me.Year, False)

            For Each pkSmat In Me.PK_Matriculas

                ' The joins go from LinhaMatricula through OfertaTurno, OfertaCurricular and
                ' MatrizCurricular to MatriculaFaltum. Because the absence join is inner, lines
                ' with no absences give no rows, and each row is one absence. Enrolment ids are
                ' inlined by BuildIN, while the two dates are bound as the @datas and @datas2
                ' parameters.
                Dim q = (DALENSINOBASICO.DB.Select(
                            DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta,
                            DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio,
                            DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo,
                            DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " PK_Turma",
                            DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " PK_Matricula",
                            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " PK_Disciplina",
                            DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " PK_TipoFalta").From(
                            DALENSINOBASICO.LinhaMatricula.Schema).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn _
                            , DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(
                            DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn,
                            DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(
                            DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn _
                            , DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(
                            DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn,
                            DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn).BuildSqlStatement) _
                      & " WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pkSmat, "") _
                      & " AND " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " BETWEEN @datas and @datas2"

                ' .Date drops the time part, and BETWEEN includes both ends, so absences on the
                ' last day of the second semester are counted. The DataTable is disposed once the
                ' batch is grouped.
                Using t = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, q,
                                                        SQL.Parameter("datas", datas(0).Date),
                                                        SQL.Parameter("datas2", datas2(1).Date))
                    ' Each result row becomes one Faltas object, and the key below is built from
                    ' its PK_Matricula, PK_Disciplina and PK_Turma values.
                    Dim faltas = GLOBAL_.UtilService.ToTypedList(Of LoaderHelperDataStructs.Faltas)(t)
                    For Each falta In faltas
                        ' Two absences of the same enrolment, subject and class share a key, so
                        ' they end up in one list.
                        Dim keyTurma As String = falta.PK_Matricula & "#" & falta.PK_Disciplina & "#" & falta.PK_Turma
                        ' Try returns a new list when the key is absent, so the list is written
                        ' back to store it in that case.
                        Dim faltasFound = ret.Try(keyTurma, New List(Of LoaderHelperDataStructs.Faltas))
                        faltasFound.Add(falta)
                        ret(keyTurma) = faltasFound
                    Next
                End Using

            Next

            ' A combination of enrolment, subject and class with no absence in the date range has
            ' no key, so lookups on the result must handle a missing key.
            Return ret

        End Function

    End Class


End Namespace
