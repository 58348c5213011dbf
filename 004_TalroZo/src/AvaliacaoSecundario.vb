' Loads, calculates and saves the secondary-level assessment of one student's enrolment.
' LoadDadosAvaliacaoAluno builds the RegistoDeAvaliacao list in two stages: it first turns the
' active habilitation's grades into records, then overlays the class enrolment rows, including
' merged curriculum additions, and finally orders the list by the course matrix. Each
' CalculaNotas* variant turns those records into matricula and habilitation DTOs, runs one
' CalculoAverbSecundario calculator, and writes its CIF, final grade and averbamento back onto the
' same record objects. GuardaAvaliacoes and GuardaAverbamentoFinalMatricula persist the
' per-disciplina results and the whole-enrolment result. CalculaEGuardaNotasMatricula runs load,
' calculate and save in that order.
Imports MilaLia.Avaliacoes
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.CalculoAverbSecundario
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Public Class AvaliacaoSecundario

    ''' <summary>
    ''' Pairs a habilitation header with its per-disciplina grade rows. The Calcula* methods check
    ''' Hab for Nothing to decide where the course code comes from. GeraEquivalenciaHabilitacao
    ''' calls Find on Disciplinas, so that list must not be Nothing; both GetHabilitacoes* builders
    ''' supply at least an empty list.
    ''' </summary>
    Public Class Habilitacoes
        Public Property Hab As HabilitacoesSecundario
        Public Property Disciplinas As List(Of HabilitacoesSecundarioNota)

        Public Sub New(Hab As HabilitacoesSecundario, Disciplinas As List(Of HabilitacoesSecundarioNota))
            Me.Hab = Hab
            Me.Disciplinas = Disciplinas
        End Sub
    End Class
    ''' <summary>
    ''' Result of one Calcula* call: the assessment records, updated in place by
    ''' GeraObjectoParaActualizacaoDados, and the averbamento for the whole enrolment.
    ''' CalculaEGuardaNotasMatricula saves the records with GuardaAvaliacoes and the averbamento
    ''' with GuardaAverbamentoFinalMatricula.
    ''' </summary>
    Public Class ResultadoDosCalculos
        Public Property disciplinas As List(Of RegistoDeAvaliacao)
        Public Property averbamento As CalculoAverbSecundario.AverbFinalMatricula

        Public Sub New(disciplinas As List(Of RegistoDeAvaliacao), averbamento As CalculoAverbSecundario.AverbFinalMatricula)
            Me.disciplinas = disciplinas
            Me.averbamento = averbamento
        End Sub
    End Class

    ''' <summary>
    ''' Returns the subset of the given matrix ids that have at least one DistribuicaoCurricular row
    ''' with Fk_TipoAvaliacao above 0. LoadDadosAvaliacaoAluno uses the result to set
    ''' DisciplinaTemAvaliacao, and GeraObjectoParaActualizacaoDados skips records without it.
    ''' </summary>
    Public Shared Function GetIdsMatrizesComAvaliacaoDefinida(idsMatrizes As List(Of Integer)) As HashSet(Of Integer)
        ' A Nothing or empty input returns an empty set without querying, because an IN clause
        ' with no values cannot be built.
        If idsMatrizes Is Nothing OrElse Not idsMatrizes.Any() Then Return New HashSet(Of Integer)()
        Dim idsParaAvaliar As List(Of Integer) = _
            DALENSINOBASICO.DB.Select($"DISTINCT {DistribuicaoCurricular.Columns.Fk_MatrizCurricular}") _
              .From(DistribuicaoCurricular.Schema) _
              .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(idsMatrizes) _
              .And(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao).IsGreaterThan(0) _
              .ExecuteDataSet().Tables(0).ColumnAsList(Of Integer)()
        Return New HashSet(Of Integer)(idsParaAvaliar)
    End Function
    ''' <summary>
    ''' Builds the assessment list for one enrolment in one class. Habilitation grades come first;
    ''' each enrolment row then either updates a matching record or adds a new one. The result is
    ''' ordered by SortDisciplinasPeloCurso. Column 0 of the query must stay Matricula.Fk_Aluno, and
    ''' the column order must match the positional Rows.Add in MergeEnsinoArticulado.
    ''' </summary>
    Public Function LoadDadosAvaliacaoAluno(idMatricula As Integer, idTurma As Integer) As List(Of RegistoDeAvaliacao)
       Dim list As New List(Of RegistoDeAvaliacao)
       ' Left joins keep disciplinas that have no grade rows yet. Their grade columns come back
       ' null and are read through DataRows.Try defaults below.
       Dim dta As DataTable = DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno, _
                                          MatrizCurricular.Columns.Fk_Disciplina, _
                                          MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                          CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, _
                                          Disciplina.Columns.NomeExtenso, _
                                         LinhaMatriculaNota.Columns.Nota1P, LinhaMatriculaNota.Columns.Nota2P, LinhaMatriculaNota.Columns.Nota3P, _
                                         LinhaMatriculaNota.Columns.Nota1PDescricao, LinhaMatriculaNota.Columns.Nota2PDescricao, LinhaMatriculaNota.Columns.Nota3PDescricao, _
                                         LinhaMatriculaNota.Columns.Fk_Alinea1Periodo, LinhaMatriculaNota.Columns.Fk_Alinea2Periodo, LinhaMatriculaNota.Columns.Fk_Alinea3Periodo, _
                                         LinhaMatriculaNotasSecundario.Columns.Nota_Cif, LinhaMatriculaNotasSecundario.Columns.NotaCF, _
                                         LinhaMatriculaNotasSecundario.Columns.Nota_Cfd, _
                                         LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2, _
                                         LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, _
                                         LinhaMatriculaNotasSecundario.Columns.Fk_Avaliacao, _
                                         LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                         LinhaMatricula.Columns.Fk_SituacaoMatricula, _
                                         LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, _
                                         Curso.Columns.Codigo_Interno, _
                                        "0 AS EnsinoArticulado", _
                                         MatrizCurricular.Columns.Pk_MatrizCurricular) _
           .From(Matricula.Schema) _
           .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
           .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
           .LeftOuterJoin(LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn) _
           .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
           .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
           .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
           .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
           .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
           .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
           .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
           .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula) _
           .And(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
           .OrderAsc(MatrizCurricular.Columns.Ordem) _
           .ExecuteDataSet().Tables(0)

        ' Only AlunoComEnsinoArticulado is read from this entity. It chooses the fallback matching
        ' rules in the loop below.
        Dim fMatricula As New Matricula(idMatricula)

        ' The matrix ids are collected before MergeEnsinoArticulado runs. Merged rows carry
        ' Pk_MatrizCurricular 0, a value that was not part of this lookup.
        Dim idsMatrizesComAvalDefinida As New HashSet(Of Integer)()
        If dta.Rows.Count > 0 Then
            Dim idsMatrizes As List(Of Integer) = dta.Distinct(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular)
            idsMatrizesComAvalDefinida = GetIdsMatrizesComAvaliacaoDefinida(idsMatrizes)
        End If

        ' MergeEnsinoArticulado adds rows to dta itself and returns it. newDta and dta are
        ' therefore the same table when additions exist.
        Dim newDta = MergeEnsinoArticulado(idMatricula, dta)

        ' Column 0 is the student id from the query. When it is 0, the method returns before
        ' reading habilitations, and the list is still empty at that point.
        Dim idAluno As Integer = newDta.FirstCell(Of Integer)(0)
        Dim codInterno As Integer = 0

        If idAluno = 0 Then Return list

        ' Only the first active habilitation record of the student is used.
        Dim habs = DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema) _
          .Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
          .And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
          .ExecuteAsCollection(Of HabilitacoesSecundarioCollection)().FirstOrDefault

        If habs IsNot Nothing Then

            ' The habilitation's course code takes priority. The enrolment row's Codigo_Interno is
            ' used only when this stays 0.
            codInterno = habs.CodigoInternoCurso

            Dim lHabs As List(Of HabilitacoesSecundarioNota) = New SubSonic.BindingListEx(Of HabilitacoesSecundarioNota)(New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habs.Pk_HabilitacoesSecundario).Load()).GetList()

            Dim HabColumnToIgnoreExams As Boolean = False

            ' The Exame11Ano flag of the record for disciplina 185 switches every record below to
            ' its own Exame11Ano flag.
            Dim h As HabilitacoesSecundarioNota = lHabs.Find(Function(x) x.Fk_Disciplina = 185)
            If h IsNot Nothing Then
                HabColumnToIgnoreExams = h.Exame11Ano
            End If


            ' Builds one record per habilitation grade row, before any enrolment row is seen, so
            ' the enrolment loop below can find and update these records.
            For Each r As HabilitacoesSecundarioNota In lHabs
                Dim componente As String = DaComponenteDisciplina(r.Fk_TipoDisciplina)
                Dim grupo As String = DaGrupo(r.Fk_TipoDisciplina)

                ' Flag rules in order. Disciplina 168 or tipo 3 sets the flag. Disciplina 185
                ' takes its own Exame11Ano. Tipo 4 sets it. If the 185 switch is on, the flag is
                ' replaced by the record's own Exame11Ano. Example: a tipo 4 record with
                ' Exame11Ano False and the switch on ends up False.
                Dim forcarDisciplinaPorAnular As Boolean = False
                If r.Fk_Disciplina = 168 Or r.Fk_TipoDisciplina = 3 Then forcarDisciplinaPorAnular = True
                If r.Fk_Disciplina = 185 Then forcarDisciplinaPorAnular = r.Exame11Ano


                If r.Fk_TipoDisciplina = 4 Then forcarDisciplinaPorAnular = True

                If HabColumnToIgnoreExams Then

                    forcarDisciplinaPorAnular = r.Exame11Ano

                End If

                Dim e As New RegistoDeAvaliacao(componente, r.NomeDisciplina, grupo, r.Nota10Ano, r.Nota11Ano, r.Nota12Ano, CStr(r.Cif), r.NotaExame, r.NotaFinal, habs.Pk_HabilitacoesSecundario, r.Fk_Disciplina, r.Fk_GrupoOpcaoDisciplinar, r.Fk_TipoDisciplina, forcarDisciplinaPorAnular, r.Pk_HabilitacoesSecundarioNotas)
                list.Add(e)
            Next

        End If

        ' Each enrolment row is matched to an existing record in steps: first an exact disciplina,
        ' grupo and tipo match, then relaxed fallbacks. A row that stays unmatched becomes a new
        ' record.
        For Each r As DataRow In newDta.Rows

            Dim idDisciplina As Integer = DataRows.Try(r, MatrizCurricular.Columns.Fk_Disciplina, 0)
            Dim idGrupo As Integer = DataRows.Try(r, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim idTipo As Integer = DataRows.Try(r, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
            Dim nomeDisciplina As String = DataRows.Try(r, Disciplina.Columns.NomeExtenso, "")
            Dim Avaliacao1P As String = DataRows.Try(r, LinhaMatriculaNota.Columns.Nota1P, "")
            Dim Avaliacao2P As String = DataRows.Try(r, LinhaMatriculaNota.Columns.Nota2P, "")
            Dim Avaliacao3P As String = DataRows.Try(r, LinhaMatriculaNota.Columns.Nota3P, "")
            Dim AvaliacaoDesc1P As String = DataRows.Try(r, LinhaMatriculaNota.Columns.Nota1PDescricao, "")
            Dim AvaliacaoDesc2P As String = DataRows.Try(r, LinhaMatriculaNota.Columns.Nota2PDescricao, "")
            Dim AvaliacaoDesc3P As String = DataRows.Try(r, LinhaMatriculaNota.Columns.Nota3PDescricao, "")
            Dim Alinea1 As Integer = DataRows.Try(r, LinhaMatriculaNota.Columns.Fk_Alinea1Periodo, 0)
            Dim Alinea2 As Integer = DataRows.Try(r, LinhaMatriculaNota.Columns.Fk_Alinea2Periodo, 0)
            Dim Alinea3 As Integer = DataRows.Try(r, LinhaMatriculaNota.Columns.Fk_Alinea3Periodo, 0)
            Dim CIF As Integer = DataRows.Try(r, LinhaMatriculaNotasSecundario.Columns.Nota_Cif, 0)
            Dim NotaCF As String = DataRows.Try(r, LinhaMatriculaNotasSecundario.Columns.NotaCF, "")
            Dim NotaCFD As String = DataRows.Try(r, LinhaMatriculaNotasSecundario.Columns.Nota_Cfd, "")
            Dim NotaExame1 As Integer = DataRows.Try(r, LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, 0)
            Dim NotaExame2 As Integer = DataRows.Try(r, LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2, 0)
            Dim NotaExameExterno1 As Integer = DataRows.Try(r, LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, 0)
            Dim NotaExameExterno2 As Integer = DataRows.Try(r, LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, 0)
            Dim idAverb As Integer = DataRows.Try(r, LinhaMatriculaNotasSecundario.Columns.Fk_Avaliacao, 0)
            Dim idLinhaMatricula As Integer = DataRows.Try(r, LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
            Dim idLinhaMatriculaNota As Integer = DataRows.Try(r, LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0)
            Dim idSituacaoMatricula As Integer = DataRows.Try(r, LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
            Dim codInterCurso As Integer = DataRows.Try(r, Curso.Columns.Codigo_Interno, 0)
            ' Enrolment query rows carry the constant 0 in EnsinoArticulado. Only rows appended by
            ' MergeEnsinoArticulado carry True.
            Dim DisciplinaEnsArticulado As Boolean = DataRows.Try(r, "EnsinoArticulado", False)
            Dim pkMatrizCurricular As Integer = DataRows.Try(r, MatrizCurricular.Columns.Pk_MatrizCurricular, 0)

            Dim temAvaliacao As Boolean = idsMatrizesComAvalDefinida.Contains(pkMatrizCurricular)

            ' The first row read sets codInterno when the habilitation gave none. Later rows
            ' cannot change it once it is non-zero.
            If codInterno = 0 Then codInterno = codInterCurso

            ' VB's And evaluates all three comparisons. The effect is the same as AndAlso because
            ' they have no side effects.
            Dim avaliacao As RegistoDeAvaliacao = list.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo And x.IDTipo = idTipo)

            ' The relaxed match is tried only for rows without an option group, or for every row
            ' when the student has articulated teaching.
            If avaliacao Is Nothing And (idGrupo = 0 OrElse fMatricula.AlunoComEnsinoArticulado) Then

                ' For articulated students, a row without a LinhaCompCurricular accepts any record
                ' whose tipo is in the same "G"-or-not component (see MesmaFormacaoGeral). A row
                ' with one accepts only a tipo 0 record.
                If fMatricula.AlunoComEnsinoArticulado Then
                    Dim cc As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, idLinhaMatricula)
                    If cc.IsNew Then
                        avaliacao = list.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo AndAlso MesmaFormacaoGeral(idTipo, x.IDTipo))
                    Else
                        avaliacao = list.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo And x.IDTipo = 0)
                    End If

                Else
                    ' For other students the match ignores tipo. The checks below then undo it
                    ' when exactly one of the two tipos is 0. Example: a row with tipo 2 found a
                    ' record with tipo 0, so avaliacao is reset to Nothing.
                    avaliacao = list.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo)
                End If


                If avaliacao IsNot Nothing Then
                    If idTipo <> 0 AndAlso avaliacao IsNot Nothing AndAlso avaliacao.IDTipo = 0 AndAlso Not fMatricula.AlunoComEnsinoArticulado Then
                        avaliacao = Nothing
                    End If

                    If idTipo = 0 AndAlso avaliacao IsNot Nothing AndAlso avaliacao.IDTipo <> 0 AndAlso Not fMatricula.AlunoComEnsinoArticulado Then
                        avaliacao = Nothing
                    End If
                End If

            End If

            ' Tipos 5 and 6 are interchangeable when both the row and the record have the same
            ' disciplina and a non-zero grupo.
            If avaliacao Is Nothing And idGrupo <> 0 And idTipo.IsIn(New Integer() {5, 6}) Then

                avaliacao = list.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo And x.IDTipo.IsIn(New Integer() {5, 6}))

            End If

            ' No record matched, so a new one is built from the enrolment row alone. It has no
            ' habilitation values.
            If avaliacao Is Nothing Then

                'No caso do ensino articulado, vem todas as disciplinas, o que causa um desdobramento nas linhas de avaliaçao.

                Dim componente As String = DaComponenteDisciplina(idTipo)
                Dim grupo As String = DaGrupo(idTipo)
                ' The combined exam grade is the highest of the four exam columns. The internal
                ' and external grades are kept apart, and GeraEquivalenciaMatricula later chooses
                ' between them.
                Dim notaExame As Integer = DaNotaExame(NotaExame1, NotaExame2, NotaExameExterno1, NotaExameExterno2)
                Dim NotaExameInterna As Integer = DaNotaExameInterna(NotaExame1, NotaExame2)
                Dim NotaExameExterna As Integer = DaNotaExameExterna(NotaExameExterno1, NotaExameExterno2)
                Dim NotaFinal As String = NotaCFD

                Dim linha As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, idLinhaMatricula)

                ' A LinhaCompCurricular row for this enrolment line marks the disciplina with the
                ' "CC - " prefix in its displayed name.
                Dim prefixoDisciplina As String = If(Not linha.IsNew, "CC - ", "")
                Dim disciplina2 As String = prefixoDisciplina & nomeDisciplina

                ' Groups 25, 26 and 43 get a suffix so that options sharing a disciplina name stay
                ' distinguishable. PREGO applies the same suffixes.
                Select Case idGrupo

                    Case 25
                        disciplina2 = disciplina2 & " (LI)"

                    Case 26
                        disciplina2 = disciplina2 & " (LII)"

                    Case 43
                        disciplina2 = disciplina2 & " (LIII)"

                End Select

                ' Same flag rules as the habilitation loop, minus the disciplina 185 handling,
                ' which needs a habilitation record.
                Dim forcarDisciplinaPorAnular As Boolean = False
                If idDisciplina = 168 Or idTipo = 3 Then forcarDisciplinaPorAnular = True
                If idTipo = 4 Then forcarDisciplinaPorAnular = True

                avaliacao = New RegistoDeAvaliacao(componente, disciplina2, grupo, Avaliacao1P, Avaliacao2P, Avaliacao3P, AvaliacaoDesc1P, AvaliacaoDesc2P, AvaliacaoDesc3P, Alinea1, Alinea2, Alinea3, CStr(CIF), CStr(notaExame), NotaFinal, idAverb, 0, idDisciplina, idGrupo, idTipo, idLinhaMatricula, idLinhaMatriculaNota, idSituacaoMatricula, NotaExameInterna, NotaExameExterna, forcarDisciplinaPorAnular, DisciplinaEnsArticulado)
                avaliacao.PK_MatrizCurricular = pkMatrizCurricular
                avaliacao.DisciplinaTemAvaliacao = temAvaliacao

                ' Only new records with situação 1 or 8 keep their line id. A 0 id makes
                ' GeraObjectoParaActualizacaoDados skip the record, and GuardaAvaliacoes skips it
                ' too unless it is articulated. Records matched in the Else branch always keep
                ' their id.
                If Not idSituacaoMatricula.IsIn(New Integer() {1, 8}) Then
                    avaliacao.IDLinhaMatricula = 0
                End If

                list.Add(avaliacao)

            Else

                ' The record came from the habilitation or an earlier row. Period, exam and
                ' identity fields are overwritten from this row, while the habilitation fields set
                ' by the first constructor are left as they were.
                Dim notaExame As Integer = DaNotaExame(NotaExame1, NotaExame2, NotaExameExterno1, NotaExameExterno2)
                Dim NotaExameInterna As Integer = DaNotaExameInterna(NotaExame1, NotaExame2)
                Dim NotaExameExterna As Integer = DaNotaExameExterna(NotaExameExterno1, NotaExameExterno2)
                Dim NotaFinal As String = NotaCFD

                avaliacao.Aval1P = Avaliacao1P
                avaliacao.Aval2P = Avaliacao2P
                avaliacao.Aval3P = Avaliacao3P
                avaliacao.Aval1PDescricao = AvaliacaoDesc1P
                avaliacao.Aval2PDescricao = AvaliacaoDesc2P
                avaliacao.Aval3PDescricao = AvaliacaoDesc3P
                avaliacao.Alinea1P = Alinea1
                avaliacao.Alinea2P = Alinea2
                avaliacao.Alinea3P = Alinea3
                avaliacao.CIF = CStr(CIF)
                avaliacao.Exame = CStr(notaExame)
                avaliacao.Final = NotaFinal
                avaliacao.IDLinhaMatricula = idLinhaMatricula
                avaliacao.IDLinhaMatriculaNota = idLinhaMatriculaNota
                avaliacao.Averbamento = idAverb
                avaliacao.IDSituacao = idSituacaoMatricula
                avaliacao.NotaExameInterna = NotaExameInterna
                avaliacao.NotaExameExterna = NotaExameExterna
                avaliacao.DisciplinaEnsArticulado = DisciplinaEnsArticulado
                avaliacao.PK_MatrizCurricular = pkMatrizCurricular
                avaliacao.DisciplinaTemAvaliacao = temAvaliacao

            End If

        Next

        ' SortDisciplinasPeloCurso reorders the records using the final codInterno and removes
        ' matched entries from list while doing so.
        Return SortDisciplinasPeloCurso(list, codInterno)

    End Function

    ''' <summary>
    ''' Appends one row per AdicaoCurriculoAluno of the enrolment to dtAvaliacoes and returns the
    ''' same table. Rows.Add is positional, so its 28 values must follow the select order in
    ''' LoadDadosAvaliacaoAluno.
    ''' </summary>
    Private Function MergeEnsinoArticulado(idMatricula As Integer, dtAvaliacoes As DataTable) As DataTable
        Dim dtAdicoes As DataTable = DALENSINOBASICO.DB.Select("*") _
          .From(AdicaoCurriculoAluno.Schema) _
          .InnerJoin(Disciplina.Pk_DisciplinaColumn, AdicaoCurriculoAluno.Fk_DisciplinaColumn) _
          .Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
          .ExecuteDataSet().Tables(0)

        ' Nothing is merged when there are no additions, or when there is no enrolment row to take
        ' the student id and course code from.
        If dtAdicoes.Rows.Count = 0 OrElse dtAvaliacoes.Rows.Count = 0 Then Return dtAvaliacoes

        Dim idAluno As Integer = dtAvaliacoes.FirstCell(Of Integer)(0)
        Dim codInterno As Integer = dtAvaliacoes.Rows(0).Try(Curso.Columns.Codigo_Interno, 0)

        For Each row As DataRow In dtAdicoes.Rows

            Dim idDisciplina As Integer = row.Try(AdicaoCurriculoAluno.Columns.Fk_Disciplina, 0)
            Dim nomeDisciplina As String = row.Try(Disciplina.Columns.NomeExtenso)
            Dim Avaliacao1P As String = row.Try(AdicaoCurriculoAluno.Columns.Nota1P)
            Dim Avaliacao2P As String = row.Try(AdicaoCurriculoAluno.Columns.Nota2P)
            Dim Avaliacao3P As String = row.Try(AdicaoCurriculoAluno.Columns.Nota3P)
            Dim AvaliacaoDesc1P As String = row.Try(AdicaoCurriculoAluno.Columns.Nota1PDescricao)
            Dim AvaliacaoDesc2P As String = row.Try(AdicaoCurriculoAluno.Columns.Nota2PDescricao)
            Dim AvaliacaoDesc3P As String = row.Try(AdicaoCurriculoAluno.Columns.Nota3PDescricao)
            Dim Alinea1 As Integer = row.Try(AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo, 0)
            Dim Alinea2 As Integer = row.Try(AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo, 0)
            Dim Alinea3 As Integer = row.Try(AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo, 0)
            Dim idAverb As Integer = row.Try(AdicaoCurriculoAluno.Columns.Fk_Avaliacao, 0)
            ' The addition's primary key is placed in the Pk_LinhaMatricula position of Rows.Add,
            ' the 23rd value, so the record's IDLinhaMatricula holds it. GuardaAvaliacoes loads
            ' AdicaoCurriculoAluno by that id for articulated records.
            Dim idLinhaMatriculaNota As Integer = row.Try(AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno, 0)
            Dim idSituacaoMatricula As Integer = row.Try(AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula, 0)
            Dim DisciplinaEnsArticulado As Boolean = True

            ' Grupo, tipo, the CIF/CF/CFD and exam columns, Pk_LinhaMatriculaNota and
            ' Pk_MatrizCurricular are all 0. Tipo 0 maps to component "CC" in
            ' DaComponenteDisciplina.
            dtAvaliacoes.Rows.Add(idAluno, idDisciplina, 0, 0, nomeDisciplina, Avaliacao1P, Avaliacao2P, Avaliacao3P, AvaliacaoDesc1P, AvaliacaoDesc2P, AvaliacaoDesc3P, Alinea1, Alinea2, Alinea3, 0, 0, 0, 0, 0, 0, 0, idAverb, idLinhaMatriculaNota, idSituacaoMatricula, 0, codInterno, DisciplinaEnsArticulado, 0)
        Next
        ' Nulls from the addition columns are replaced after the rows are added, before the caller
        ' reads them.
        dtAvaliacoes.UnNullify("", False)
        Return dtAvaliacoes
    End Function

    ''' <summary>
    ''' Picks the higher of two grade strings when both are numeric. Otherwise a numeric CFD wins,
    ''' and failing that notaCF is returned unchanged. Examples: ("12","14") gives "14", ("15","14")
    ''' gives "15", ("","13") gives "13", ("12","") gives "12".
    ''' </summary>
    Public Shared Function DaNotaFinal(notaCF As String, notaCFD As String) As String
        If IsNumeric(notaCF) AndAlso IsNumeric(notaCFD) Then
            If CInt(notaCFD) > CInt(notaCF) Then
                Return notaCFD
            Else
                Return notaCF
            End If
        Else
            If IsNumeric(notaCFD) Then
                Return notaCFD
            Else
                Return notaCF
            End If
        End If
    End Function
    ''' <summary>
    ''' Combined exam grade is the plain maximum of internal and external phases. Example: (12, 0,
    ''' 15, 0) gives 15. All zeros give 0, meaning no exam.
    ''' </summary>
    Public Shared Function DaNotaExame(nota1f As Integer, nota2f As Integer, nota1fext As Integer, nota2fext As Integer) As Integer
        Return {nota1f, nota2f, nota1fext, nota2fext}.Max
    End Function
    ''' <summary>
    ''' Highest of the two internal phases. (0, 0) gives 0, which GeraEquivalenciaMatricula treats
    ''' as no internal exam.
    ''' </summary>
    Public Shared Function DaNotaExameInterna(nota1f As Integer, nota2f As Integer) As Integer
        Return {nota1f, nota2f}.Max
    End Function
    ''' <summary>
    ''' Highest of the two external phases. A non-zero result makes GeraEquivalenciaMatricula prefer
    ''' it over the internal grade.
    ''' </summary>
    Public Shared Function DaNotaExameExterna(nota1fext As Integer, nota2fext As Integer) As Integer
        Return {nota1fext, nota2fext}.Max
    End Function
    ''' <summary>
    ''' Maps tipos 2, 4, 5 and 6 to group letters A to D. Any other tipo, including 0, gets an empty
    ''' string.
    ''' </summary>
    Public Shared Function DaGrupo(idTipo As Integer) As String
        Select Case idTipo
            Case 2
                Return "A"
            Case 4
                Return "B"
            Case 5
                Return "C"
            Case 6
                Return "D"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Maps a tipo to a component letter through fixed id sets, checked in order. Tipo 0 gives
    ''' "CC", and any tipo outside all the sets gives "". Example: 22 gives "G", 5 gives "E", 24
    ''' gives "C".
    ''' </summary>
    Public Shared Function DaComponenteDisciplina(idTipo As Integer) As String
        If idTipo.IsIn(New Integer() {1, 2, 8, 9, 21, 22}) Then Return "G"
        If idTipo.IsIn(New Integer() {3, 4, 5, 6}) Then Return "E"
        If idTipo.IsIn(New Integer() {11, 12, 13, 14, 25, 26}) Then Return "T"
        If idTipo.IsIn(New Integer() {10, 23, 24}) Then Return "C"
        If idTipo = 0 Then Return "CC"
        Return ""
    End Function

    ''' <summary>
    ''' Tipo 0 is compatible with anything. Otherwise both tipos must be "G", or both must not be.
    ''' Example: (1, 21) is True, (1, 3) is False, (3, 11) is True.
    ''' </summary>
    Public Shared Function MesmaFormacaoGeral(idTipo1 As Integer, idTipo2 As Integer) As Boolean
        If idTipo1 = 0 OrElse idTipo2 = 0 Then Return True

        Return (DaComponenteDisciplina(idTipo1) = "G") = (DaComponenteDisciplina(idTipo2) = "G")

    End Function

    ''' <summary>
    ''' Fixed key/value table of per-disciplina averbamento options with "--" at key 0.
    ''' GuardaAvaliacoes branches on keys 1, 2 and 3 of the stored Averbamento.
    ''' </summary>
    Public Function DaAvaliacoes() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))
        dt.AcceptChanges()
        dt.Rows.Add(0, "--")
        dt.Rows.Add(1, "P - Progride")
        dt.Rows.Add(2, "NP - Não progride")
        dt.Rows.Add(3, "A - Aprovado")
        dt.Rows.Add(4, "NA - Não aprovado")
        dt.Rows.Add(5, "AE - Admitido a exame")
        Return dt
    End Function
    ''' <summary>
    ''' Fixed key/value table of enrolment averbamento options. CalculaNotasArtisticasComum folds
    ''' keys 3 and 4 into 1 and 2 in terms of these keys.
    ''' </summary>
    Public Function AverbFinalMatricula() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))
        dt.AcceptChanges()
        dt.Rows.Add(0, "--")
        dt.Rows.Add(1, "Transita")
        dt.Rows.Add(2, "Não Transita")
        dt.Rows.Add(3, "Concluiu")
        dt.Rows.Add(4, "Não Concluiu")
        dt.Rows.Add(5, "Situação Pendente")
        Return dt
    End Function

    ''' <summary>
    ''' Reads the stored enrolment averbamento for the enrolment's current class. It returns 0, the
    ''' "--" key, when no row exists.
    ''' </summary>
    Public Function DaAverbamentoMatricula(idMatricula As Integer) As Integer
        Dim fMatricula As New Matricula(idMatricula)

        Dim dt As AvaliacaoMatriculaTurma = DALENSINOBASICO.DB.Select.From(AvaliacaoMatriculaTurma.Schema). _
         Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(idMatricula).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(fMatricula.Fk_Turma). _
         ExecuteSingle(Of AvaliacaoMatriculaTurma)

        If dt Is Nothing Then Return 0


        Return dt.Fk_AvaliacaoMatricula
    End Function
    ''' <summary>
    ''' Variant using CalculoDeAverbamentos9128. Unlike CalculaNotas, it does not reduce the tipo
    ''' 4/5/6 lists and passes no foreign-equivalence flag.
    ''' </summary>
    Public Function CalculaNotas9128(idMatricula As Integer, idAno As Integer, disciplinas As List(Of RegistoDeAvaliacao), habs As Habilitacoes) As ResultadoDosCalculos
        Dim fMatricula As New Matricula(idMatricula)
        Dim fTurma As New Turma(fMatricula.Fk_Turma)

        Dim codInterno As Integer = 0
        Dim IgnorarExames As Boolean = False
        ' With no habilitation, the course code comes from the class's course and exams are not
        ' ignored.
        If habs.Hab Is Nothing Then
            Dim c As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(fTurma.Pk_Turma)

            Dim fCurso As New Curso(c.PK_Curso)
            codInterno = fCurso.Codigo_Interno
        Else
            codInterno = habs.Hab.CodigoInternoCurso
            IgnorarExames = habs.Hab.IgnorarExames
        End If

        Dim discMatricula As List(Of DTODisciplinasDaMatricula) = GeraEquivalenciaMatricula(disciplinas)
        Dim discHabs As List(Of DTODisciplinaDaHabilitacao) = GeraEquivalenciaHabilitacao(disciplinas, habs, fTurma.AnoLectivo)

        Dim anoLetivo As Integer = fTurma.AnoLectivo
        ' When the enrolment's level is above the year being evaluated and the class's school year
        ' is the one tested here, the calculator gets the previous school year. The equivalences
        ' above still use the class's own year.
        If fMatricula.Fk_Nivel > idAno AndAlso fTurma.AnoLectivo = 2023 Then
            anoLetivo -= 1
        End If

        Dim oCalculos As New CalculoAverbSecundario.CalculoDeAverbamentos9128

        oCalculos.FillContext(CType(idAno, CalculoAverbSecundario.Anos), codInterno, discMatricula, discHabs, anoLetivo, IgnorarExames, fMatricula.Fk_Aluno)

        Dim oAverb As CalculoAverbSecundario.AverbFinalMatricula = oCalculos.GetAverbamento()

        ' The calculator's DTOs are copied back onto the caller's list. The returned list is that
        ' same list object.
        Dim actualizados As List(Of RegistoDeAvaliacao) = GeraObjectoParaActualizacaoDados(disciplinas, oCalculos.disciplinas)

        Return New ResultadoDosCalculos(actualizados, oAverb)

    End Function

    ''' <summary>
    ''' Main calculation path. It works on a deep copy so that the tipo 4 and tipo 5/6 reductions
    ''' below do not remove records from the caller's list. Results are still written onto the
    ''' caller's original records.
    ''' </summary>
    Public Function CalculaNotas(idMatricula As Integer, idAno As Integer, disciplinas As List(Of RegistoDeAvaliacao), habs As Habilitacoes, Optional forcarIgnorarExames As Boolean = False) As ResultadoDosCalculos
        Dim fMatricula As New Matricula(idMatricula)
        Dim fTurma As New Turma(fMatricula.Fk_Turma)

        Dim codInterno As Integer = 0
        Dim IgnorarExames As Boolean = False
        Dim EquivEstrang = False
        If habs.Hab Is Nothing Then
            Dim c As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(fTurma.Pk_Turma)

            Dim fCurso As New Curso(c.PK_Curso)
            codInterno = fCurso.Codigo_Interno
        Else
            codInterno = habs.Hab.CodigoInternoCurso
            IgnorarExames = habs.Hab.IgnorarExames
            EquivEstrang = habs.Hab.EquivalenciaEstrangeira11Ano
        End If

        Dim listaOrdenada = Objects.DeepClone(disciplinas)

        ' The comparisons for tipo 5/6 and tipo 4 records use IDSituacao order, so the lowest
        ' situação values are chosen first when topping up.
        Dim listaDisciplinasTipoAB = listaOrdenada.FindAll(Function(x) x.IDTipo.IsIn(New Integer() {5, 6}))

        Dim listaDisciplinasTipoAB_Ordenada = listaDisciplinasTipoAB.OrderBy(Function(x) x.IDSituacao).ToList()

        Dim listaDisciplinasTipoAB_ComportamentoReprovada As List(Of RegistoDeAvaliacao) = listaOrdenada.FindAll(Function(x) x.IDTipo = 4)

        Dim listaDisciplinasTipoComportReprov_Ordenada = listaDisciplinasTipoAB_ComportamentoReprovada.OrderBy(Function(x) x.IDSituacao).ToList()

        ' When there are more than two tipo 4 records and one has situação 2, only two count.
        ' Situação 1 records are kept, and the rest of the two come from the others in situação
        ' order. Example: situações 1, 2, 2, 3 keep the 1 and the first 2. Three records with
        ' situação 1 keep all three.
        If listaDisciplinasTipoComportReprov_Ordenada.Count > 2 AndAlso listaDisciplinasTipoComportReprov_Ordenada.Any(Function(x) x.IDSituacao = 2) Then
            Dim listPositivas As List(Of RegistoDeAvaliacao) = listaDisciplinasTipoComportReprov_Ordenada.FindAll(Function(x) x.IDSituacao = 1)

            Dim positivasEmFalta As Integer = 2 - listPositivas.Count

            If positivasEmFalta > 0 Then
                listPositivas.AddRange(listaDisciplinasTipoComportReprov_Ordenada.Where(Function(x) x.IDSituacao <> 1).Take(positivasEmFalta))
            End If

            ' The kept records go back at the end of the copy, which changes their position in the
            ' list given to the calculator.
            listaOrdenada.RemoveAll(Function(x) x.IDTipo = 4)

            listaOrdenada.AddRange(listPositivas)

        End If

        ' Same reduction for tipos 5 and 6 taken together.
        If listaDisciplinasTipoAB_Ordenada.Count > 2 AndAlso listaDisciplinasTipoAB_Ordenada.Any(Function(x) x.IDSituacao = 2) Then
            Dim listPositivas As List(Of RegistoDeAvaliacao) = listaDisciplinasTipoAB_Ordenada.FindAll(Function(x) x.IDSituacao = 1)

            Dim positivasEmFalta As Integer = 2 - listPositivas.Count

            If positivasEmFalta > 0 Then
                listPositivas.AddRange(listaDisciplinasTipoAB_Ordenada.Where(Function(x) x.IDSituacao <> 1).Take(positivasEmFalta))
            End If

            listaOrdenada.RemoveAll(Function(x) x.IDTipo.IsIn(New Integer() {5, 6}))

            listaOrdenada.AddRange(listPositivas)

        End If

        'forca ignorar exames
        If forcarIgnorarExames Then IgnorarExames = forcarIgnorarExames

        ' The equivalences use the reduced copy. Records dropped from it get no calculator DTO, so
        ' GeraObjectoParaActualizacaoDados leaves them unchanged.
        Dim discMatricula As List(Of DTODisciplinasDaMatricula) = GeraEquivalenciaMatricula(listaOrdenada)
        Dim discHabs As List(Of DTODisciplinaDaHabilitacao) = GeraEquivalenciaHabilitacao(listaOrdenada, habs, fTurma.AnoLectivo)

        Dim anoLetivo As Integer = fTurma.AnoLectivo
        If fMatricula.Fk_Nivel > idAno AndAlso fTurma.AnoLectivo = 2023 Then
            anoLetivo -= 1
        End If

        Dim oCalculos As New CalculoAverbSecundario.CalculoDeAverbamentos
        oCalculos.FillContext(CType(idAno, CalculoAverbSecundario.Anos), codInterno, discMatricula, discHabs, anoLetivo, IgnorarExames, fMatricula.Fk_Aluno, EquivEstrang)

        Dim oAverb As CalculoAverbSecundario.AverbFinalMatricula = oCalculos.GetAverbamento()
        'actualizamos apenas os dados necessários para persistir
        Dim actualizados As List(Of RegistoDeAvaliacao) = GeraObjectoParaActualizacaoDados(disciplinas, oCalculos.disciplinas)

        Return New ResultadoDosCalculos(actualizados, oAverb)
    End Function
    ''' <summary>
    ''' Articulated-teaching variant. It does not use exam ignoring or the school-year adjustment,
    ''' and the calculator gets no school year.
    ''' </summary>
    Public Function CalculaNotasArticulado(idMatricula As Integer, idAno As Integer, disciplinas As List(Of RegistoDeAvaliacao), habs As Habilitacoes) As ResultadoDosCalculos
        Dim fMatricula As New Matricula(idMatricula)
        Dim fTurma As New Turma(fMatricula.Fk_Turma)

        Dim codInterno As Integer = 0
        If habs.Hab Is Nothing Then
            Dim c As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(fTurma.Pk_Turma)

            Dim fCurso As New Curso(c.PK_Curso)
            codInterno = fCurso.Codigo_Interno
        Else
            codInterno = habs.Hab.CodigoInternoCurso
        End If

        Dim discMatricula As List(Of DTODisciplinasDaMatricula) = GeraEquivalenciaMatricula(disciplinas)
        Dim discHabs As List(Of DTODisciplinaDaHabilitacao) = GeraEquivalenciaHabilitacao(disciplinas, habs, fTurma.AnoLectivo)

        Dim oCalculos As New CalculoAverbSecundario.CalculoDeAverbArticulado

        oCalculos.FillContext(CType(idAno, CalculoAverbSecundario.Anos), codInterno, discMatricula, discHabs, fMatricula.Fk_Aluno)

        Dim gOAverb As CalculoAverbSecundario.AverbFinalMatricula = oCalculos.GetAverbamento()

        Dim Actualizados As List(Of RegistoDeAvaliacao) = GeraObjectoParaActualizacaoDados(disciplinas, oCalculos.disciplinas)

        Return New ResultadoDosCalculos(Actualizados, gOAverb)
    End Function

    ''' <summary>
    ''' Artistic-course variant. It may create a replacement habilitation through PREGO, and it
    ''' downgrades a Concluiu result when the habilitation's Pat is missing or below 10.
    ''' </summary>
    Public Function CalculaNotasArtisticas(idMatricula As Integer, idAno As Integer, disciplinas As List(Of RegistoDeAvaliacao), habs As Habilitacoes) As ResultadoDosCalculos
        Dim fMatricula As New Matricula(idMatricula)
        Dim fTurma As New Turma(fMatricula.Fk_Turma)

        Dim codInterno As Integer = 0
        If habs.Hab Is Nothing Then
            Dim c As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(fTurma.Pk_Turma)

            Dim fCurso As New Curso(c.PK_Curso)
            codInterno = fCurso.Codigo_Interno
        Else
            codInterno = habs.Hab.CodigoInternoCurso
        End If

        Dim discMatricula As List(Of DTODisciplinasDaMatricula) = GeraEquivalenciaMatricula(disciplinas)
        Dim discHabs As List(Of DTODisciplinaDaHabilitacao) = GeraEquivalenciaHabilitacao(disciplinas, habs, fTurma.AnoLectivo)

        ' The And evaluates both sides. For year 15, which GetNomeTurma labels 11º, with a course
        ' where IsArtisticoComum holds, PREGO replaces the active qualification record in the
        ' database and the method calls itself with it, but only when the class's course code is
        ' not such a course. Otherwise the calculation goes on with the current record.
        If idAno = 15 And EnsinoSecundario.CodigosCursoSecundario.IsArtisticoComum(codInterno) Then
            Dim c As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(fTurma.Pk_Turma)
            Dim fCurso As New Curso(c.PK_Curso)
            If Not EnsinoSecundario.CodigosCursoSecundario.IsArtisticoComum(fCurso.Codigo_Interno) Then
                codInterno = fCurso.Codigo_Interno
                Dim hz As Habilitacoes = PREGO(discHabs, fMatricula.Fk_Aluno, codInterno)
                ' The new habilitation's course code is the non-comum one checked above, so the
                ' recursive call takes the normal path.
                Return CalculaNotasArtisticas(idMatricula, idAno, disciplinas, hz)
            End If
        End If


        Dim oCalculos As New CalculoAverbSecundario.CalculoDeAverbArtistico

        oCalculos.FillContext(CType(idAno, CalculoAverbSecundario.Anos), codInterno, discMatricula, discHabs, fMatricula.Fk_Aluno)
        Dim gOAverb As CalculoAverbSecundario.AverbFinalMatricula = oCalculos.GetAverbamento()

        Dim Actualizados As List(Of RegistoDeAvaliacao) = GeraObjectoParaActualizacaoDados(disciplinas, oCalculos.disciplinas)

        Dim utils As New GLOBAL_.UtilService()

        ' Example: Pat "9.5" turns Concluiu into NaoConcluiu, and an absent habilitation does too.
        ' Other outcomes pass through unchanged.
        If gOAverb = CalculoAverbSecundario.AverbFinalMatricula.Concluiu Then
            If habs.Hab Is Nothing OrElse habs.Hab.Pat Is Nothing OrElse utils.CDouble(habs.Hab.Pat) < 10 Then
                gOAverb = CalculoAverbSecundario.AverbFinalMatricula.NaoConcluiu
            End If
        End If

        Return New ResultadoDosCalculos(Actualizados, gOAverb)
    End Function

    ''' <summary>
    ''' Common artistic variant. Unlike CalculaNotasArtisticas, for year 15 with a comum course it
    ''' always calls PREGO and hands the calculation to CalculaNotasArtisticas, without checking the
    ''' class's course first.
    ''' </summary>
    Public Function CalculaNotasArtisticasComum(idMatricula As Integer, idAno As Integer, disciplinas As List(Of RegistoDeAvaliacao), habs As Habilitacoes) As ResultadoDosCalculos
        Dim fMatricula As New Matricula(idMatricula)
        Dim fTurma As New Turma(fMatricula.Fk_Turma)

        Dim codInterno As Integer = 0
        If habs.Hab Is Nothing Then
            Dim c As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(fTurma.Pk_Turma)
            Dim fCurso As New Curso(c.PK_Curso)
            codInterno = fCurso.Codigo_Interno
        Else
            codInterno = habs.Hab.CodigoInternoCurso
        End If

        Dim discMatricula As List(Of DTODisciplinasDaMatricula) = GeraEquivalenciaMatricula(disciplinas)
        Dim discHabs As List(Of DTODisciplinaDaHabilitacao) = GeraEquivalenciaHabilitacao(disciplinas, habs, fTurma.AnoLectivo)

        If idAno = 15 And EnsinoSecundario.CodigosCursoSecundario.IsArtisticoComum(codInterno) Then
            Dim c As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(fTurma.Pk_Turma)
            Dim fCurso As New Curso(c.PK_Curso)
            codInterno = fCurso.Codigo_Interno
            ' PREGO writes to the database: the active habilitation is deactivated and a new one
            ' is created before the calculation runs.
            Dim hz As Habilitacoes = PREGO(discHabs, fMatricula.Fk_Aluno, codInterno)
            Return CalculaNotasArtisticas(idMatricula, idAno, disciplinas, hz)
        End If

        Dim oCalculos As New CalculoAverbSecundario.CalculoDeAverbArtisticoComum

        oCalculos.FillContext(CType(idAno, CalculoAverbSecundario.Anos), codInterno, discMatricula, discHabs)

        Dim oAverb As CalculoAverbSecundario.AverbFinalMatricula = oCalculos.GetAverbamento()

        Dim actualizados As List(Of RegistoDeAvaliacao) = GeraObjectoParaActualizacaoDados(disciplinas, oCalculos.disciplinas)

        ' The enrolment result is folded from the Concluiu/NaoConcluiu pair into
        ' Transita/NaoTransita.
        If oAverb = CalculoAverbSecundario.AverbFinalMatricula.Concluiu Then
            oAverb = CalculoAverbSecundario.AverbFinalMatricula.Transita
        End If
        If oAverb = CalculoAverbSecundario.AverbFinalMatricula.NaoConcluiu Then
            oAverb = CalculoAverbSecundario.AverbFinalMatricula.NaoTransita
        End If

        ' The same folding is applied per disciplina in terms of the AverbFinalMatricula keys: 3
        ' becomes 1 and 4 becomes 2. Records skipped by GeraObjectoParaActualizacaoDados are
        ' folded as well.
        For Each a As RegistoDeAvaliacao In actualizados
            If a.Averbamento = 3 Then
                a.Averbamento = 1
            End If
            If a.Averbamento = 4 Then
                a.Averbamento = 2
            End If
        Next

        Return New ResultadoDosCalculos(actualizados, oAverb)

    End Function
    ''' <summary>
    ''' Variant using CalculoDeAverbCT, which receives the Pat grade as an integer.
    ''' </summary>
    Public Function CalculaNotasCT(idMatricula As Integer, idAno As Integer, disciplinas As List(Of RegistoDeAvaliacao), habs As Habilitacoes) As ResultadoDosCalculos
        Dim fMatricula As New Matricula(idMatricula)
        Dim fTurma As New Turma(fMatricula.Fk_Turma)

        Dim codInterno As Integer = 0
        Dim pat As Integer
        If habs.Hab Is Nothing Then
            Dim c As DALDTOs.DTOCursoTurma = New EnsinoBasico.CurriculosService().DaCursoDaTurma(fTurma.Pk_Turma)
            Dim fCurso As New Curso(c.PK_Curso)
            codInterno = fCurso.Codigo_Interno
            pat = 0
        Else
            codInterno = habs.Hab.CodigoInternoCurso
            ' A blank Pat gives 0. Otherwise the parsed value is rounded by CInt to the nearest
            ' integer, with ties going to the even one. Example: 12.5 gives 12 and 13.5 gives 14.
            pat = If(String.IsNullOrWhiteSpace(habs.Hab.Pat), 0, CInt(EnsinoBasico.UtilService.CDouble(habs.Hab.Pat)))
        End If

        Dim discMatricula As List(Of DTODisciplinasDaMatricula) = GeraEquivalenciaMatricula(disciplinas)
        Dim discHabs As List(Of DTODisciplinaDaHabilitacao) = GeraEquivalenciaHabilitacao(disciplinas, habs, fTurma.AnoLectivo)

        Dim oCalculos As New CalculoAverbSecundario.CalculoDeAverbCT

        oCalculos.FillContext(CType(idAno, CalculoAverbSecundario.Anos), codInterno, discMatricula, discHabs, pat)

        Dim oAverb As CalculoAverbSecundario.AverbFinalMatricula = oCalculos.GetAverbamento()

        Dim actualizados As List(Of RegistoDeAvaliacao) = GeraObjectoParaActualizacaoDados(disciplinas, oCalculos.disciplinas)

        Return New ResultadoDosCalculos(actualizados, oAverb)

    End Function

    ''' <summary>
    ''' Copies CIF, final grade and averbamento from the calculator's DTOs onto the matching
    ''' records, by disciplina, grupo and tipo, and returns the same list. Records without a line
    ''' id, without a defined assessment, or without a DTO are left untouched.
    ''' </summary>
    Private Function GeraObjectoParaActualizacaoDados(disciplinasMatricula As List(Of RegistoDeAvaliacao), disciplinas As List(Of DTODisciplinaDaHabilitacao)) As List(Of RegistoDeAvaliacao)
        For Each d As RegistoDeAvaliacao In disciplinasMatricula
            If d.IDLinhaMatricula = 0 Then Continue For

            If Not d.DisciplinaTemAvaliacao Then Continue For

            Dim r As DTODisciplinaDaHabilitacao = disciplinas.Find(Function(x) x.Disciplina.ID = d.IDDisciplina And x.Disciplina.IDGrupo = d.IDGrupo And x.Disciplina.IDTipo = d.IDTipo)
            If r Is Nothing Then Continue For
            d.CIF = CStr(r.CIF)
            d.Final = r.NotaFinal
            d.Averbamento = CInt(r.Averbamento)

        Next
        Return disciplinasMatricula
    End Function
    ''' <summary>
    ''' Builds one matricula DTO per record. A non-zero external exam takes priority over the
    ''' internal one and sets the external flag. Example: internal 14 and external 11 give 11,
    ''' marked external. The eighth argument is True for tipo 0 records.
    ''' </summary>
    Private Function GeraEquivalenciaMatricula(disciplinas As List(Of RegistoDeAvaliacao)) As List(Of DTODisciplinasDaMatricula)
        Dim list As New List(Of DTODisciplinasDaMatricula)
        For Each r As RegistoDeAvaliacao In disciplinas
            Dim nExame As Integer = 0
            Dim isExameExterno As Boolean = False
            If r.NotaExameExterna <> 0 Then
                nExame = r.NotaExameExterna
                isExameExterno = True
            Else
                nExame = r.NotaExameInterna
            End If

            list.Add(New DTODisciplinasDaMatricula(r.IDDisciplina, r.IDGrupo, r.IDTipo, r.IDSituacao, r.Aval3P, nExame, isExameExterno, r.IDTipo = 0, r.IDLinhaMatriculaNota))
        Next
        Return list
    End Function
    ''' <summary>
    ''' Builds one habilitation DTO per record, carrying the habilitation's yearly grades, CIF,
    ''' final grade, the exam split into two slots, and the 11th and 12th year exam flags. The
    ''' habilitation row is looked up by disciplina, grupo and tipo.
    ''' </summary>
    Private Function GeraEquivalenciaHabilitacao(disciplinas As List(Of RegistoDeAvaliacao), habs As Habilitacoes, anoLetivo As Integer) As List(Of DTODisciplinaDaHabilitacao)
        Dim disc As New List(Of CalculoAverbSecundario.DTODisciplinaDaHabilitacao)
        Dim u As New GLOBAL_.UtilService()
        Dim HabColumnToIgnoreExams As Boolean = False

        ' The starting switch comes from the first habilitation row for disciplina 185, whatever
        ' its grupo or tipo.
        Dim h As HabilitacoesSecundarioNota = habs.Disciplinas.Find(Function(x) x.Fk_Disciplina = 185)
        If h IsNot Nothing Then
            HabColumnToIgnoreExams = h.Exame11Ano
        End If


        For Each r As RegistoDeAvaliacao In disciplinas
            Dim d As New DTODisciplina(r.IDDisciplina, r.IDGrupo, r.IDTipo)

            ' The exam counts as the one that gave the final grade when its string equals the
            ' final grade and that grade is non-zero. That exam goes to the second slot, and any
            ' other exam goes to the first. Example: exam "14" with final "14" gives hExame2 = 14.
            ' Exam "12" with final "14" gives hExame1 = 12.
            Dim HasExam As Boolean = (r.HabExame = r.HabNotaFinal) And (u.CDouble(r.HabNotaFinal) <> 0)
            Dim hExame1 As Integer = 0
            Dim hExame2 As Integer = 0

            If HasExam Then
                hExame2 = CInt(u.CDouble(r.HabExame))
            Else
                hExame1 = CInt(u.CDouble(r.HabExame))
            End If

            Dim Forcar11 As Boolean = False
            Dim Forcar12 As Boolean = False

            Dim hds As HabilitacoesSecundarioNota = habs.Disciplinas.Find(Function(x) x.Fk_Disciplina = d.ID And x.Fk_GrupoOpcaoDisciplinar = d.IDGrupo And x.Fk_TipoDisciplina = d.IDTipo)

            ' From the tested school year onwards, both flags come only from the matching
            ' habilitation row. Without that row both stay False.
            If anoLetivo >= 2023 Then
                If hds IsNot Nothing Then
                    Forcar11 = hds.Exame11Ano
                    Forcar12 = hds.Exame12Ano
                End If

            Else

                ' For earlier years the flags follow fixed disciplina and tipo rules. The 12th
                ' year flag is set for disciplina 168, tipo 3, and disciplinas 379, 1019 and 1022
                ' with tipo 1.
                If r.IDDisciplina = 168 Or r.IDTipo = 3 Then Forcar12 = True

                If r.IDDisciplina = 379 And r.IDTipo = 1 Then Forcar12 = True
                If r.IDDisciplina = 1019 And r.IDTipo = 1 Then Forcar12 = True
                If r.IDDisciplina = 1022 And r.IDTipo = 1 Then Forcar12 = True

                If r.IDDisciplina = 185 Then 'M.afectação
                    If hds IsNot Nothing Then
                        Forcar11 = hds.Exame11Ano
                        ' Assigning the switch here carries over to all later records in this
                        ' loop, not just this one.
                        HabColumnToIgnoreExams = hds.Exame11Ano
                    End If
                End If

                ' Tipo 4 sets the 11th year flag, unless the switch is on and a habilitation row
                ' exists, in which case that row's Exame11Ano decides.
                If r.IDTipo = 4 Then Forcar11 = True
                If HabColumnToIgnoreExams And hds IsNot Nothing Then
                    Forcar11 = hds.Exame11Ano
                End If

            End If



            Dim discHab As New DTODisciplinaDaHabilitacao(d, r.Hab10Ano, r.Hab11Ano, r.Hab12Ano, CInt(u.CDouble(r.HabCIF)), r.HabNotaFinal, hExame1, hExame2, Forcar11, Forcar12, r.IDLinhaMatriculaNota)

            ' The DTO keeps the habilitation row's key when one matched. Otherwise Id keeps
            ' whatever the constructor set.
            If hds IsNot Nothing Then
                discHab.Id = hds.Pk_HabilitacoesSecundarioNotas
            End If

            disc.Add(discHab)
        Next
        Return disc
    End Function
    ''' <summary>
    ''' Loads the student's first active habilitation and its grade rows. Hab is Nothing when there
    ''' is none, and the Calcula* methods then take the course code from the class.
    ''' </summary>
    Public Function GetHabilitacoesParaCalculos(idMatricula As Integer) As Habilitacoes
        Dim fMat As New Matricula(idMatricula)

        Dim habs = DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema) _
          .Where(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
          .And(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fMat.Fk_Aluno) _
          .ExecuteAsCollection(Of HabilitacoesSecundarioCollection)().FirstOrDefault
        Dim lHabs As New List(Of HabilitacoesSecundarioNota)
        If habs IsNot Nothing Then
            lHabs = New SubSonic.BindingListEx(Of HabilitacoesSecundarioNota)(New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habs.Pk_HabilitacoesSecundario).Load()).GetList()
        End If
        Return New Habilitacoes(habs, lHabs)
    End Function
    ''' <summary>
    ''' Loads a habilitation by key. Hab is never Nothing here; when the key is not found it is a
    ''' new, unsaved entity, its grade list stays empty, and the Calcula* methods read their course
    ''' code from it.
    ''' </summary>
    Public Function GetHabilitacoesParaCalculosPelaHabilitacao(fkHabilitacao As Integer) As Habilitacoes
        Dim habs As New HabilitacoesSecundario(fkHabilitacao)
        Dim lHabs As New List(Of HabilitacoesSecundarioNota)
        If habs IsNot Nothing AndAlso Not habs.IsNew Then
            lHabs = New SubSonic.BindingListEx(Of HabilitacoesSecundarioNota)(New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habs.Pk_HabilitacoesSecundario).Load()).GetList()
        End If
        Return New Habilitacoes(habs, lHabs)
    End Function

    ''' <summary>
    ''' Reorders records by the official course matrix for the course code. Records matching a
    ''' matrix entry come first in Ordem order, and the rest follow in their original order. Matched
    ''' records are removed from the list passed in. Example: matrix order X, Y and records [Z, Y,
    ''' X] give [X, Y, Z].
    ''' </summary>
    Private Function SortDisciplinasPeloCurso(disciplinas As List(Of RegistoDeAvaliacao), codInternoCurso As Integer) As List(Of RegistoDeAvaliacao)
        Dim list As New List(Of RegistoDeAvaliacao)
        Dim dta As DataTable = DALENSINOBASICO.DB.Select($"DISTINCT {MatrizCurricular.Columns.Ordem}", _
                                         MatrizCurricular.Columns.Fk_Disciplina, _
                                         MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                         CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina) _
            .From(Curso.Schema) _
            .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
            .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(Curso.Columns.Codigo_Interno).IsEqualTo(codInternoCurso) _
            .And(Curso.Columns.CursoOficial).IsNotEqualTo(0) _
            .OrderAsc(MatrizCurricular.Columns.Ordem) _
            .ExecuteDataSet().Tables(0)
        For Each r As DataRow In dta.Rows
            Dim idDisciplina As Integer = DataRows.Try(r, MatrizCurricular.Columns.Fk_Disciplina, 0)
            Dim idGrupo As Integer = DataRows.Try(r, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim idTipo As Integer = DataRows.Try(r, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
            Dim e As RegistoDeAvaliacao = disciplinas.Find(Function(x) x.IDDisciplina = idDisciplina And x.IDGrupo = idGrupo And x.IDTipo = idTipo)
            If e Is Nothing Then
                'Do nothing
            Else
                list.Add(e)
                disciplinas.Remove(e)
            End If

        Next
        list.AddRange(disciplinas)
        Return list
    End Function
    ''' <summary>
    ''' Saves each habilitation grade row with the same audit string. The record for disciplina 168
    ''' always gets Exame12Ano set to True before saving.
    ''' </summary>
    Public Sub GuardaConfiguracaoExames(lHabs As List(Of HabilitacoesSecundarioNota), user As String, ip As String)
        Dim cb As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
        For Each h As HabilitacoesSecundarioNota In lHabs
            If h.Fk_Disciplina = 168 Then h.Exame12Ano = True

            h.Save(cb)
        Next

    End Sub
    ''' <summary>
    ''' Persists period grades, CIF, CF/CFD and averbamento for each record. Articulated records go
    ''' to AdicaoCurriculoAluno. Other records go to a LinhaMatriculaNota row plus its
    ''' LinhaMatriculaNotasSecundario row.
    ''' </summary>
    Public Sub GuardaAvaliacoes(lista As List(Of RegistoDeAvaliacao), notasQualitativas As List(Of TabelaAvaliacaoQuantitativaQualitativa), user As String, ip As String)
        ' Differences are logged before anything is written, so the log compares against the
        ' stored values. Any logging exception is caught and the save goes ahead.
        Try
            LogAvaliacoesSecundario.RegistaDiferencasAvaliacoes(lista, user, ip)
        Catch ex As Exception
            Dim mm As String = ex.ToString()
        End Try

        For Each r As RegistoDeAvaliacao In lista

            ' A blank grade clears its description, so no description is stored without a grade.
            If String.IsNullOrWhiteSpace(r.Aval1P) Then r.Aval1PDescricao = ""
            If String.IsNullOrWhiteSpace(r.Aval2P) Then r.Aval2PDescricao = ""
            If String.IsNullOrWhiteSpace(r.Aval3P) Then r.Aval3PDescricao = ""

            If r.DisciplinaEnsArticulado Then
                ' For articulated records IDLinhaMatricula holds the addition's key, as set up by
                ' MergeEnsinoArticulado.
                Dim adic As New AdicaoCurriculoAluno(r.IDLinhaMatricula)
                adic.Nota1P = r.Aval1P
                adic.Nota2P = r.Aval2P
                adic.Nota3P = r.Aval3P
                adic.Nota1PDescricao = r.Aval1PDescricao
                adic.Nota2PDescricao = r.Aval2PDescricao
                adic.Nota3PDescricao = r.Aval3PDescricao
                adic.Nota1PPositiva = VerificaNotaPositiva(notasQualitativas, r.Aval1P.Trim())
                adic.Nota2PPositiva = VerificaNotaPositiva(notasQualitativas, r.Aval2P.Trim())
                adic.Nota3PPositiva = VerificaNotaPositiva(notasQualitativas, r.Aval3P.Trim())
                adic.Fk_Alinea1Periodo = r.Alinea1P
                adic.Fk_Alinea2Periodo = r.Alinea2P
                adic.Fk_Alinea3Periodo = r.Alinea3P
                adic.Fk_Avaliacao = r.Averbamento
                adic.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
            Else
                ' Records with line id 0 are not saved. LoadDadosAvaliacaoAluno sets 0 for new
                ' records whose situação is not 1 or 8.
                If r.IDLinhaMatricula = 0 Then Continue For

                Dim linhaM As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, r.IDLinhaMatricula)
                linhaM.Fk_LinhaMatricula = r.IDLinhaMatricula
                linhaM.Nota1P = r.Aval1P.Trim()
                linhaM.Nota1PDescricao = r.Aval1PDescricao.Trim()
                linhaM.Nota1PPositiva = VerificaNotaPositiva(notasQualitativas, r.Aval1P.Trim())
                linhaM.Nota2P = r.Aval2P.Trim()
                linhaM.Nota2PDescricao = r.Aval2PDescricao.Trim()
                linhaM.Nota2PPositiva = VerificaNotaPositiva(notasQualitativas, r.Aval2P.Trim())
                linhaM.Nota3P = r.Aval3P.Trim()
                linhaM.Nota3PDescricao = r.Aval3PDescricao.Trim()
                linhaM.Nota3PPositiva = VerificaNotaPositiva(notasQualitativas, r.Aval3P.Trim())

                ' A new grade row is saved first so that it has a primary key for looking up and
                ' linking the secondary row below.
                If linhaM.IsNew Then
                    linhaM.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
                End If

                Dim linhaS As New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, linhaM.Pk_LinhaMatriculaNota)

                linhaS.Fk_LinhaMatriculaNotas = linhaM.Pk_LinhaMatriculaNota

                linhaS.Nota_Cif = CInt(r.CIF)

                Dim isDisciplinaAvaliacaoQualitativa As Boolean = MacauService.IsDisciplinaAvaliacaoQualitativa(r.PK_MatrizCurricular)

                ' Averbamento 1 stores the third-period grade as CF, and also as CFD when the
                ' disciplina is qualitative and that grade is not blank. Averbamento 2 clears
                ' both.
                If r.Averbamento.IsIn(New Integer() {2, 1}) Then
                    If r.Averbamento = 1 Then
                        linhaS.NotaCF = r.Aval3P
                        linhaS.Nota_Cfd = If(isDisciplinaAvaliacaoQualitativa AndAlso Not If(String.IsNullOrWhiteSpace(r.Aval3P), True, False), r.Aval3P, "")
                    Else
                        linhaS.NotaCF = ""
                        linhaS.Nota_Cfd = ""
                    End If

                Else
                    linhaS.NotaCF = ""

                    ' When there is an internal exam, or one was already recorded, CF is the final
                    ' grade. Otherwise, only for averbamento 3, CF is the third-period grade
                    ' (qualitative) or the numeric CIF.
                    If r.NotaExameInterna <> 0 OrElse linhaS.TemRegistoExame Then

                        If IsNumeric(r.CIF) AndAlso IsNumeric(r.NotaExameInterna) Then

                            linhaS.NotaCF = r.Final
                        End If

                    Else

                        If r.Averbamento = 3 Then
                            If isDisciplinaAvaliacaoQualitativa Then
                                linhaS.NotaCF = r.Aval3P
                            Else
                                If IsNumeric(r.CIF) Then
                                    linhaS.NotaCF = r.CIF
                                End If
                            End If

                        End If

                    End If

                    ' Non-qualitative CFD is kept only when it is numeric and above 9. Example:
                    ' Final "9" stores "", Final "10" stores "10".
                    If isDisciplinaAvaliacaoQualitativa Then
                        linhaS.Nota_Cfd = If(String.IsNullOrWhiteSpace(r.Final), "", r.Final)
                    Else
                        linhaS.Nota_Cfd = If(IsNumeric(r.Final) AndAlso CDbl(r.Final) > 9, r.Final, "")
                    End If

                End If

                linhaS.Fk_Avaliacao = r.Averbamento
                ' Alínea fields are assigned only when they differ.
                If Not linhaM.Fk_Alinea1Periodo = r.Alinea1P Then linhaM.Fk_Alinea1Periodo = r.Alinea1P
                If Not linhaM.Fk_Alinea2Periodo = r.Alinea2P Then linhaM.Fk_Alinea2Periodo = r.Alinea2P
                If Not linhaM.Fk_Alinea3Periodo = r.Alinea3P Then linhaM.Fk_Alinea3Periodo = r.Alinea3P

                ' The grade row is saved before its secondary row, in the same order used when
                ' creating it above.
                linhaM.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
                linhaS.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
            End If

        Next

    End Sub
    ''' <summary>
    ''' Updates the single enrolment-and-class averbamento row, or creates it when missing, then
    ''' saves it with the audit string.
    ''' </summary>
    Public Sub GuardaAverbamentoFinalMatricula(idMatricula As Integer, idTurma As Integer, idAverbamento As Integer, user As String, ip As String)
        Dim avMat As AvaliacaoMatriculaTurma = DALENSINOBASICO.DB.Select.From(AvaliacaoMatriculaTurma.Schema) _
           .Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
           .And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(idTurma) _
           .ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection)().FirstOrDefault

        If avMat Is Nothing Then
            avMat = New AvaliacaoMatriculaTurma
            avMat.Fk_Matricula = idMatricula
            avMat.Fk_Turma = idTurma
            avMat.Fk_AvaliacaoMatricula = idAverbamento
        Else
            avMat.Fk_AvaliacaoMatricula = idAverbamento
        End If

        avMat.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
    End Sub
    ''' <summary>
    ''' A blank grade is not positive. A numeric grade is positive above 9, and CInt rounds first,
    ''' so "9.6" counts as 10 and is positive. Any other text is looked up, ignoring case, in the
    ''' given qualitative table. If it is missing there, the fixed CEI list decides, and a grade
    ''' found in neither list is not positive.
    ''' </summary>
    Public Shared Function VerificaNotaPositiva(notasQualitativas As List(Of TabelaAvaliacaoQuantitativaQualitativa), nota As String) As Boolean
        Dim n = nota
        If n = "" Then Return False
        If IsNumeric(n) Then
            Return CInt(n) > 9
        Else
            Dim not1 As TabelaAvaliacaoQuantitativaQualitativa = notasQualitativas.Find(Function(x) x.Valor.ToUpper() = n.ToUpper())
            If not1 Is Nothing Then
                Dim ne = GetNotasCEI().Find(Function(x) x.Valor.ToUpper() = n.ToUpper())
                If ne Is Nothing Then Return False
                Return ne.NotaPositiva
            Else
                Return not1.NotaPositiva
            End If
        End If
    End Function
    ''' <summary>
    ''' Fixed list of four qualitative grades. Only "I" has the negative flag. VerificaNotaPositiva
    ''' uses it as a fallback.
    ''' </summary>
    Public Shared Function GetNotasCEI() As List(Of DALDTOs.DTOTipoAvaliacao)
        Dim dta As New List(Of DALDTOs.DTOTipoAvaliacao)

        dta.Add(New DALDTOs.DTOTipoAvaliacao(0, "I", "Insuficiente", False, 1, True))
        dta.Add(New DALDTOs.DTOTipoAvaliacao(0, "S", "Suficiente", True, 2, True))
        dta.Add(New DALDTOs.DTOTipoAvaliacao(0, "B", "Bom", True, 3, True))
        dta.Add(New DALDTOs.DTOTipoAvaliacao(0, "MB", "Muito Bom", True, 4, True))
        Return dta
    End Function
    ''' <summary>
    ''' Filters GetNotasCEI by its positive flag, which gives the "S", "B" and "MB" entries.
    ''' </summary>
    Public Shared Function GetNotasCEIPositivas() As List(Of DALDTOs.DTOTipoAvaliacao)
        Dim todas = GetNotasCEI()

        Return todas.Where(Function(x) x.NotaPositiva).ToList()
    End Function

    ''' <summary>
    ''' Full pipeline for one enrolment: load the records, load the habilitation, calculate with
    ''' CalculaNotas using the class's year and without forced exam ignoring, then save the
    ''' per-disciplina results before the enrolment averbamento.
    ''' </summary>
    Public Sub CalculaEGuardaNotasMatricula(idMatricula As Integer, idTurma As Integer, user As String, ip As String)
        Dim avaliacoes As List(Of RegistoDeAvaliacao) = LoadDadosAvaliacaoAluno(idMatricula, idTurma)
        Dim habs As Habilitacoes = GetHabilitacoesParaCalculos(idMatricula)

        Dim res As ResultadoDosCalculos = CalculaNotas(idMatricula, GetAnoAvaliar(idTurma), avaliacoes, habs, False)
        Dim cx As New EnsinoSecundario.CurriculosService()

        Dim notasQualit As List(Of TabelaAvaliacaoQuantitativaQualitativa) = cx.DaListaNotasAvaliacaoQualitativa(1, 5).GetList()

        GuardaAvaliacoes(res.disciplinas, notasQualit, user, ip)
        GuardaAverbamentoFinalMatricula(idMatricula, idTurma, CInt(res.averbamento), user, ip)

    End Sub
    ''' <summary>
    ''' Runs CalculaEGuardaNotasMatricula for the first enrolment the query returns for the student
    ''' in the given school year. The query has no ordering, so with several enrolments the choice
    ''' is not fixed. With none, it does nothing.
    ''' </summary>
    Public Sub CalculaEGuardaNotasMatriculaPorIDAluno(idAluno As Integer, anoLectivo As Integer, user As String, ip As String)
        Dim dtMat As DataTable = DALENSINOBASICO.DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Turma).From(Matricula.Schema) _
             .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
             .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
             .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
             .ExecuteDataSet().Tables(0)

        If dtMat.Rows.Count = 0 Then Exit Sub

        Dim r As DataRow = dtMat.Rows(0)
        Dim idMatricula As Integer = r.Try(Matricula.Columns.Pk_Matricula, 0)
        Dim idTurma As Integer = r.Try(Matricula.Columns.Fk_Turma, 0)

        CalculaEGuardaNotasMatricula(idMatricula, idTurma, user, ip)
    End Sub


    ''' <summary>
    ''' The class's Fk_Ano is the idAno passed to the Calcula* methods. GetNomeTurma labels 14, 15
    ''' and 16.
    ''' </summary>
    Public Shared Function GetAnoAvaliar(idTurma As Integer) As Integer
        Return New Turma(idTurma).Fk_Ano
    End Function
    ''' <summary>
    ''' Prefixes the class designation with the year label for Fk_Ano 14 to 16. Example: Fk_Ano 15
    ''' with designation "B" gives "11º B". Other years return the designation alone.
    ''' </summary>
    Public Function GetNomeTurma(idTurma As Integer) As String
        Dim t As New Turma(idTurma)
        Select Case t.Fk_Ano
            Case 14
                Return "10º " & t.Designacao
            Case 15
                Return "11º " & t.Designacao
            Case 16
                Return "12º " & t.Designacao
            Case Else
                Return t.Designacao
        End Select

    End Function
    ''' <summary>
    ''' Replaces the student's active habilitation with a new one for the given course code and
    ''' copies the given DTOs into new grade rows. First requires an active habilitation, and the
    ''' official Curso for the code must exist because its fields are read.
    ''' </summary>
    Private Function PREGO(habilitacoes As List(Of DTODisciplinaDaHabilitacao), idAluno As Integer, codInterno As Integer) As Habilitacoes
        Dim habs As HabilitacoesSecundario = _
            DALIDENT.DB.Select.From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteAsCollection(Of HabilitacoesSecundarioCollection).First
        Dim fCurso As Curso = DALENSINOBASICO.DB.Select.From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).IsEqualTo(codInterno).And(Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteSingle(Of Curso)

        ' The old record is deactivated and saved before the new one is created, so the student is
        ' left with one active habilitation, the new one.
        habs.Activo = False
        habs.Save()

        ' Only the 10th year fields are copied. The 11th and 12th year fields, Pat, averages and
        ' registration fields are reset, and the course fields come from the official Curso.
        Dim newHabs As New HabilitacoesSecundario
        newHabs.Activo = True
        newHabs.AnoLect10Ano = habs.AnoLect10Ano
        newHabs.AnoLect10AnoTexto = habs.AnoLect10AnoTexto
        newHabs.AnoLect11Ano = 0
        newHabs.AnoLect11AnoTexto = ""
        newHabs.AnoLect12Ano = 0
        newHabs.AnoLect12AnoTexto = ""
        newHabs.CodigoInternoCurso = codInterno
        newHabs.DataDiploma = New Date(1900, 1, 1)
        newHabs.DataProjecto = New Date(1900, 1, 1)
        newHabs.EnsinoArticulado = False
        newHabs.Fk_Aluno = idAluno
        newHabs.Fk_Curriculo = fCurso.Pk_Curso
        newHabs.Fk_NivelEscolar = fCurso.Fk_NivelEnsino
        newHabs.Fk_ProfessorOrientador = 0
        newHabs.Folha = ""
        newHabs.Livro = ""
        newHabs.Media = 0.0
        newHabs.MediaDeAcesso = 0.0
        newHabs.NomeCurriculo = fCurso.Nome
        newHabs.Pat = ""
        newHabs.Projecto = ""
        newHabs.RegistoManual = False
        newHabs.Transita10Ano = habs.Transita10Ano
        newHabs.Transita11Ano = False
        newHabs.Transita12Ano = False
        newHabs.Save()

        Dim ids As IEnumerable(Of Integer) = habilitacoes.Select(Function(x) x.Disciplina.ID).Distinct()

        ' Disciplina names are loaded in one query over the distinct ids instead of once per DTO.
        Dim lstDisc As List(Of Disciplina) = New SubSonic.BindingListEx(Of Disciplina)(New DisciplinaCollection().Where(Disciplina.Columns.Pk_Disciplina, SubSonic.Comparison.In, ids).Load()).GetList

        Dim lHabs As New List(Of HabilitacoesSecundarioNota)

        ' Every exam flag of the new grade rows starts as False, and the record is marked as a
        ' curricular component when its tipo is 0.
        For Each h As DTODisciplinaDaHabilitacao In habilitacoes
            Dim a As New HabilitacoesSecundarioNota
            a.Cif = CDbl(h.CIF)
            a.CompCurricular = (h.Disciplina.IDTipo = 0)
            a.Conclusao = ""
            a.DataConclusao = New Date(1900, 1, 1)
            a.Exame10Ano = False
            a.Exame11Ano = False
            a.Exame12Ano = False
            a.ExameExterno = False
            a.Fk_Disciplina = h.Disciplina.ID
            a.Fk_GrupoOpcaoDisciplinar = h.Disciplina.IDGrupo
            a.Fk_HabilitacoesSecundario = newHabs.Pk_HabilitacoesSecundario
            a.Fk_TipoDisciplina = h.Disciplina.IDTipo

            Dim nome = lstDisc.Find(Function(x) x.Pk_Disciplina = a.Fk_Disciplina).NomeExtenso

            ' Same group suffixes as LoadDadosAvaliacaoAluno, so names match the records built
            ' there.
            Select Case a.Fk_GrupoOpcaoDisciplinar

                Case 25
                    nome = nome & " (LI)"

                Case 26
                    nome = nome & " (LII)"

                Case 43
                    nome = nome & " (LIII)"

            End Select

            a.NomeDisciplina = nome
            a.Nota10Ano = h.Nota10
            a.Nota11Ano = h.Nota11
            a.Nota12Ano = h.Nota12
            a.NotaExame = CStr(h.Exame)
            a.NotaFinal = h.NotaFinal
            a.RegistoManual = False
            a.Save()
            lHabs.Add(a)
        Next

        Dim hs As New Habilitacoes(newHabs, lHabs)

        Return hs
    End Function

    ''' <summary>
    ''' Returns who last changed a grade row of the enrolment and when, ignoring ModifiedBy values
    ''' matching the LIKE pattern, in which "_" matches any single character. The newest row by
    ''' ModifiedOn wins. With no rows, it returns an empty name and a fixed sentinel date.
    ''' </summary>
    Public Function GetLastUserChangeOnGrades(idMatricula As Integer) As Tuple(Of String, Date)
        Dim d As DataTable = DALENSINOBASICO.DB.Select(LinhaMatriculaNota.ModifiedByColumn.QualifiedName, LinhaMatriculaNota.ModifiedOnColumn.QualifiedName).From(LinhaMatricula.Schema) _
            .InnerJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
            .And(LinhaMatriculaNota.Columns.ModifiedBy).NotLike("%I9_%") _
            .OrderDesc(LinhaMatriculaNota.Columns.ModifiedOn) _
            .ExecuteDataSet().Tables(0)
        If d.Rows.Count = 0 Then
            Return New Tuple(Of String, Date)("", New Date(1900, 1, 1))
        Else
            Return New Tuple(Of String, Date)(d.Rows(0).Try(LinhaMatriculaNota.Columns.ModifiedBy), d.Rows(0).Try(Of Date)(LinhaMatriculaNota.Columns.ModifiedOn, New Date(1900, 1, 1)))
        End If

    End Function
End Class
