' Builds the exam map for one class and period as a DataTable with one row per enrolment. Each row
' holds the order number and name, seven cells for each discipline in lDisciplinas, then the
' situation text, the process number and three legend columns. The single method loads the
' enrolment rows with one grouped query. It then fetches absences, grades, line situations and
' evaluation links in bulk for all those enrolments and fills each row discipline by discipline.
' Legend texts build up across all students and are copied onto every row at the end, just before
' sorting.
Imports Newtonsoft.Json
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.StringsAndChars


Namespace EnsinoSecundario
Partial Public Class ImpressoesService


    ''' <summary>
    ''' Returns the filled and sorted table. The position of each discipline in lDisciplinas decides
    ''' which FJ/FI/CF/CIF/AV/NF/EX column group it fills. The flags control CIF visibility
    ''' (mostraCIFNegativo, comCifPositivosNasReprov), whether absences show for status code 4
    ''' (mostraFaltasSeExcuidoPorFaltas), which exam phase feeds EX (fase), whether points fields
    ''' are read (notasEmPontos), and how the situation text is replaced by an evaluation (comAverb,
    ''' semAverbPositivos, semAverNegativos).
    ''' </summary>
    Public Function ImprimirMapa003FExames(pkTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, maxDataSituacaoEF As Date, lDisciplinas As List(Of DALDTOs.DTODisciplinasTurma),
                                           ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, soMatriculados As Boolean,
                                           comAverb As Boolean, semAverb As Boolean, semAverbPositivos As Boolean, semAverNegativos As Boolean,
                                           comCifPositivosNasReprov As Boolean, formatoNome As FormatoNomeAluno, mostraFaltasSeExcuidoPorFaltas As Boolean, mostraCIFNegativo As Boolean, notasEmPontos As Boolean, fase As FaseS03Ex) As DataTable


        Dim UTILS As New TalroZo.GLOBAL_.UtilService
        Dim MTSrv = New EnsinoBasico.MatriculasNovoLayoutService()
        Dim MSrv = New MatriculasService()
        Dim FALTASrv = New FaltasService()
        Dim AVALSrv = New EnsinoBasico.UtilService
        ' ordem stores each alínea id already written to descAlineas. listaCodigosNotas stores
        ' each non-numeric grade code already written to legendaNotas. These accumulators are
        ' shared by all students, so each description appears once in the whole map.
        Dim ordem As New List(Of Integer)
        Dim descAlineas As String = ""
        Dim listaCodigosNotas As New List(Of String)
        Dim legendaNotas As String = ""
        Dim legendaAverbamentos As New List(Of String)

        Dim T As New GalmelioDal.DALENSINOBASICO.Turma(pkTurma)

        ' Each row is added positionally with Alunorow.ToArray(), so the order of these Add calls
        ' must match the order values are appended below. That order is two leading cells, seven
        ' per discipline, then the trailing columns. For example, with three disciplines the table
        ' has 2 + 21 + 5 = 28 columns.
        Dim RTBL As New DataTable
        RTBL.Columns.Add("Num_Matricula", GetType(String))
        RTBL.Columns.Add("Nome", GetType(String))
        For i As Integer = 1 To lDisciplinas.Count
            RTBL.Columns.Add("FJ" & i, GetType(String))
            RTBL.Columns.Add("FI" & i, GetType(String))
            RTBL.Columns.Add("CF" & i, GetType(String))
            RTBL.Columns.Add("CIF" & i, GetType(String))
            RTBL.Columns.Add("AV" & i, GetType(String))
            RTBL.Columns.Add("NF" & i, GetType(String))
            RTBL.Columns.Add("EX" & i, GetType(String))
        Next
        RTBL.Columns.Add("Averbamentos", GetType(String))
        RTBL.Columns.Add("Num_Processo", GetType(Integer))
        RTBL.Columns.Add("Alineas", GetType(String))
        RTBL.Columns.Add("LegendaNotas", GetType(String))
        RTBL.Columns.Add("LegendaAverbamentos", GetType(String))
        RTBL.AcceptChanges()

        Dim sqlDataAlunos As String
        ' Every selected column is grouped except DataSituacao (Max) and the enrolment's turma
        ' (Min). An enrolment whose lines differ in Transita or line situation can therefore come
        ' back as several rows. The loop handles that with listaAlunosAdicionadosDT.
        sqlDataAlunos = DB.Select(New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", SubSonic.AggregateFunction.Max),
                                 New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", SubSonic.AggregateFunction.Min),
                                 New SubSonic.Aggregate(LinhaMatricula.TransitaAnoColumn, "Transita", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.Fk_NivelColumn, "IDNivel", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", SubSonic.AggregateFunction.GroupBy)).From(Matricula.Schema).
                                  InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                  InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                  InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement()

        ' The filters are appended as a HAVING clause to the built statement, so they apply to the
        ' grouped offer turma and line situation. Line situation 9 is always excluded, and
        ' soMatriculados narrows the result further to 1 and 8.
        sqlDataAlunos += " HAVING " + OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"
        sqlDataAlunos += " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9"
        If soMatriculados Then
            sqlDataAlunos += " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"
        End If
        Dim dtDataAlunos As DataTable = Q(Basico, sqlDataAlunos,
                                          Parameter("pkTurma", pkTurma))
        ' These lists drive every bulk lookup below. A grade or absence row for an enrolment
        ' outside listaPKMatriculas is never read.
        Dim listaPKMatriculas As List(Of Integer) = dtDataAlunos.Distinct(Of Integer)("PK_Matricula").ToList()
        Dim listaPKDisciplinasTurma As List(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList()
        Dim listaPKOfertasCurriculares As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList()

        Dim ALUNOS As Dictionary(Of Integer, GalmelioDal.DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dtDataAlunos.Distinct(Of Integer)("IDAluno"))

        ' Keys have the form "PKM#FK_OfertaCurricular", as rebuilt at CHAVE below. Item(0) is read
        ' as a status code and Item(1) as a date string that may be missing or invalid.
        Dim listaSituacoesLinhasMatricula = MTSrv.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(listaPKMatriculas, listaPKOfertasCurriculares, 1)
        ' Filtered per student and discipline with DataTable.Select on matricula, discipline,
        ' option group and discipline type. A discipline without a type correspondence is filtered
        ' with type 0.
        Dim rtblFaltas As DataTable = FALTASrv.DaListaNumeroFaltasPorPeriodoSecundario(listaPKMatriculas, dataInicio, dataTermo, lDisciplinas, periodo, pkTurma, False)

        ' Filtered with the same expression as the absences. Rows carry either ValorNota or an
        ' alínea, plus the link to the secondary grade line and the evaluation outcome.
        Dim rtblNotas As DataTable = MSrv.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(listaPKDisciplinasTurma, listaPKMatriculas, periodo, pkTurma)
        ' Keyed by situation id. Only the Abreviatura is read, for situations other than 1 and 8.
        Dim SITUACOES = EnsinoBasico.UtilService.HashSituacao(dtDataAlunos.Distinct(Of Integer)("IDSituacao"))

        'configuração de importação
        Dim cfgImportacao As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
        'Ier filtrada pelas matriculas
        Dim lIerPorMatricula As List(Of AvaliacaoMatriculaTurma) = New SubSonic.Select().From(Of AvaliacaoMatriculaTurma)().Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(listaPKMatriculas).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection)().GetList()

        'tabela de avaliacoes
        Dim Avaliacoes As List(Of AvaliacaoMatricula) = New AvaliacaoMatriculaCollection().Load().GetList()


        ' Records each enrolment already handled, so extra grouped rows for the same PK_Matricula
        ' are skipped. An enrolment also stays in this list when it is later skipped by Continue
        ' For.
        Dim listaAlunosAdicionadosDT As New List(Of Integer)

        'está determinada a tabela
        'vamos preencher a info
        Dim Nomes = GLOBAL_.AlunoService.GetNomeAlunoFormatado(ALUNOS.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
        For Each r As DataRow In dtDataAlunos.Rows
            Dim PKM As Integer = CInt(r("PK_Matricula"))
            If Not listaAlunosAdicionadosDT.Contains(PKM) Then
                listaAlunosAdicionadosDT.Add(PKM)
                Dim Processo As GalmelioDal.DALIDENT.IdentAluno = ALUNOS.Item(CInt(r("IDAluno")))
                Dim Alunorow As New List(Of String)

                ' When the enrolment's minimum turma is not this class, the order number comes
                ' from MatriculaSecundarioExtra.Numeracao for this class, or "0" when there is no
                ' such record. For example, a student enrolled elsewhere with Numeracao 7 here
                ' shows "7". With ordemProcesso set, the process number replaces either value.
                Dim NumOrdem = UTILS.TryGetValue(Of String)(r("NumeroOrdem"), "0")
                Dim _T = UTILS.TryGetValue(Of Integer)(r("TurmaNaMatricula"), 0)
                If T.Pk_Turma <> _T Then
                    Dim _M = New SubSonic.Select().From(Of MatriculaSecundarioExtra)().Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(PKM).And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of MatriculaSecundarioExtra)()
                    NumOrdem = "0"
                    If _M IsNot Nothing Then NumOrdem = _M.Numeracao.ToString()
                End If
                If ordemProcesso Then NumOrdem = Processo.NumeroProcesso.ToString()
                Alunorow.Add(NumOrdem)
                Alunorow.Add(Nomes(Processo.Pk_IdentAluno))

                ' Holds the not-evaluated reason text, and stays empty when NaoAvaliacao is false.
                ' When it is set, it blanks every CF cell to "--" after the discipline is
                ' processed and replaces the situation text at the end of the row.
                Dim m_c_as_n_av_ex As String = ""

                Dim NaoSujeitoAval As Boolean = UTILS.TryGetValue(Of Boolean)(r("NaoAvaliacao"), False)
                If NaoSujeitoAval Then
                    Dim motAv As New MotivoNaoSujeitoAvaliacao(UTILS.TryGetValue(Of Integer)(r("IDNaoAval"), 0))
                    m_c_as_n_av_ex = motAv.Motivo
                End If

                'inicializacao do id da avaliacao
                Dim idAvaliacao As Integer = 0
                'vai ver o exame - é uma ier adicionada 
                Dim ier As AvaliacaoMatriculaTurma = lIerPorMatricula.Find(Function(a) a.Fk_Matricula = PKM)
                ' Only the first evaluation link found for the enrolment is used. With none,
                ' idAvaliacao stays 0 and the lookup in Avaliacoes near the end normally finds
                ' nothing.
                If ier IsNot Nothing Then idAvaliacao = ier.Fk_AvaliacaoMatricula

                'Carrega dados extra do aluno do secundario
                Dim alunoSecundario = GalmelioDal.DALIDENT.DB.Select().From(GalmelioDal.DALIDENT.HabilitacoesSecundario.Schema) _
                                      .Where(GalmelioDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(Processo.Pk_IdentAluno) _
                                      .And(GalmelioDal.DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                      .ExecuteSingle(Of GalmelioDal.DALIDENT.HabilitacoesSecundario)()

                ' Carrega a colecção de notas do aluno
                Dim listaHabilitacoesSecundarioNotas = New List(Of GalmelioDal.DALIDENT.HabilitacoesSecundarioNota)
                ' Prior-qualification grades are loaded only for an active record with a positive
                ' key. Otherwise the list stays empty, so every FirstOrDefault below returns
                ' Nothing.
                If alunoSecundario IsNot Nothing AndAlso alunoSecundario.Pk_HabilitacoesSecundario > 0 Then
                    listaHabilitacoesSecundarioNotas = New GalmelioDal.DALIDENT.HabilitacoesSecundarioNotaCollection() _
                                                       .Where(GalmelioDal.DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, alunoSecundario.Pk_HabilitacoesSecundario) _
                                                       .Load().GetList()
                End If

                Dim PATurma As Integer = 0

                If alunoSecundario IsNot Nothing Then
                    PATurma = CInt(UTILS.CDouble(alunoSecundario.Pat))
                End If

                ' Appends exactly seven values per discipline, in the column order FJ, FI, CF,
                ' CIF, AV, NF, EX, whichever branch is taken.
                For Each DT As DALDTOs.DTODisciplinasTurma In lDisciplinas
                    Dim fkTipoDisc As Integer = 0
                    ' fkTipoDisc stays 0 when the matrix has no type correspondence. It still
                    ' takes part in the absence and grade filters and in the type checks below.
                    Dim cDisc = New GalmelioDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario("Fk_MatrizCurricular", DT.FK_MatrizCurricular)
                    If cDisc IsNot Nothing AndAlso cDisc.Pk_CorrespondenciaTipoDisciplina <> 0 Then fkTipoDisc = cDisc.Fk_TipoDisciplina
                    Dim MEDIA_INTEIRO = "--"
                    Dim TotalFaltasJustificadas As Integer = 0
                    Dim TotalFaltasInjustidicadas As Integer = 0
                    Dim tipoFalta As Integer = 0
                    Dim ConceitoInterno As String = "--"
                    Dim notaCF As String = "--"
                    Dim notaCalculada As String = "--"
                    Dim notaCFporValores = "--"
                    Dim imprimir As Boolean = False
                    ' A status code from the line situation is shown only if its date is on or
                    ' before the cutoff. Code 4 is compared with maxDataSituacaoEF and every other
                    ' code with dataTermo. A missing or unparsable date leaves imprimir False, and
                    ' a line dated one day after the cutoff also falls through to the grade
                    ' branch.
                    Dim CHAVE = PKM & "#" & DT.FK_OfertaCurricular
                    If listaSituacoesLinhasMatricula.ContainsKey(CHAVE) Then
                        tipoFalta = listaSituacoesLinhasMatricula(CHAVE).Item(0)
                        Dim data As String = listaSituacoesLinhasMatricula(CHAVE).Item(1)
                        If IsDate(data) Then
                            Dim dataDT = CDate(data)
                            If tipoFalta = 4 Then
                                If maxDataSituacaoEF >= dataDT Then imprimir = True
                            Else
                                If dataTermo >= dataDT Then imprimir = True
                            End If

                        End If
                    End If

                    ' The first matching code replaces CF with its abbreviation, and no grade rows
                    ' are read for it. Code 4 may still total absences when
                    ' mostraFaltasSeExcuidoPorFaltas is set. Any other code, or any code not yet
                    ' due, goes to the Else branch, which computes absences and grades.
                    If tipoFalta = 5 And imprimir Then
                        MEDIA_INTEIRO = "NF"
                    ElseIf tipoFalta = 4 And imprimir Then
                        MEDIA_INTEIRO = "EF"
                        'faltas
                        If mostraFaltasSeExcuidoPorFaltas Then
                            Dim filter = "Fk_Matricula = " & PKM & " AND Fk_Disciplina = " & DT.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & DT.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & fkTipoDisc
                            ' Absence types 1 and 3 add to the unjustified total, type 4 adds to
                            ' the justified total, and other types are ignored. For example, rows
                            ' (1, 2), (3, 1) and (4, 5) give 3 unjustified and 5 justified.
                            For Each f In rtblFaltas.Select(filter & " AND Fk_TipoDisciplina = " & fkTipoDisc)
                                Dim numFaltas = UTILS.TryGetValue(Of Integer)(f("Faltas"), 0)
                                Select Case UTILS.TryGetValue(Of Integer)(f("Fk_TipoFalta"), 0)
                                    Case 1
                                        TotalFaltasInjustidicadas += numFaltas
                                    Case 3
                                        TotalFaltasInjustidicadas += numFaltas
                                    Case 4
                                        TotalFaltasJustificadas += numFaltas
                                End Select
                            Next
                        End If

                    ElseIf tipoFalta = 2 And imprimir Then
                        MEDIA_INTEIRO = "AM"
                    ElseIf tipoFalta = 3 And imprimir Then
                        MEDIA_INTEIRO = "TR"
                    ElseIf tipoFalta = 9 And imprimir Then
                        MEDIA_INTEIRO = "AS"
                    ElseIf tipoFalta = 7 And imprimir Then
                        MEDIA_INTEIRO = "MT"
                    ElseIf tipoFalta = 10 And imprimir Then
                        MEDIA_INTEIRO = "AB"
                    ElseIf tipoFalta = 11 And imprimir Then
                        MEDIA_INTEIRO = "F"
                    Else
                        'faltas
                        Dim filter = "Fk_Matricula = " & PKM & " AND Fk_Disciplina = " & DT.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & DT.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & fkTipoDisc
                        ' Same absence totalling as the code 4 branch, but here it always runs.
                        For Each f In rtblFaltas.Select(filter & " AND Fk_TipoDisciplina = " & fkTipoDisc)
                            Dim numFaltas = UTILS.TryGetValue(Of Integer)(f("Faltas"), 0)
                            Select Case UTILS.TryGetValue(Of Integer)(f("Fk_TipoFalta"), 0)
                                Case 1
                                    TotalFaltasInjustidicadas += numFaltas
                                Case 3
                                    TotalFaltasInjustidicadas += numFaltas
                                Case 4
                                    TotalFaltasJustificadas += numFaltas
                            End Select
                        Next

                        'notas
                        For Each n In rtblNotas.Select(filter)
                            Dim nota_value As String = n.Try("ValorNota")
                            Dim fk_alinea As Integer = UTILS.TryGetValue(Of Integer)(n("Fk_Alinea"), 0)
                            Dim pkLinhaMatNota As Integer = UTILS.TryGetValue(Of Integer)(n("PK_LinhaMatriculaNota"), 0)
                            ' A non-empty ValorNota becomes CF. A non-numeric value is also added
                            ' once to legendaNotas as "code - description", with "; " before every
                            ' entry after the first.
                            If nota_value <> "" Then
                                Dim notaDesc = UTILS.TryGetValue(Of String)(n("DescricaoNota"), "")
                                MEDIA_INTEIRO = nota_value
                                If Not IsNumeric(nota_value) Then
                                    If Not listaCodigosNotas.Contains(nota_value) Then
                                        If legendaNotas = "" Then
                                            legendaNotas &= nota_value & " - " & notaDesc
                                        Else
                                            legendaNotas &= "; " & nota_value & " - " & notaDesc
                                        End If
                                    End If
                                    listaCodigosNotas.Add(nota_value)
                                End If
                            ElseIf fk_alinea <> 0 Then
                                Dim valor_alinea As String = UTILS.TryGetValue(Of String)(n("ValorAlinea"), "")
                                Dim desc_alinea As String = UTILS.TryGetValue(Of String)(n("DescricaoAlinea"), "")
                                MEDIA_INTEIRO = valor_alinea
                                If Not ordem.Contains(fk_alinea) Then
                                    ordem.Add(fk_alinea)
                                    If Trim(descAlineas) = "" Then
                                        descAlineas &= valor_alinea & " » " & desc_alinea
                                    Else
                                        descAlineas &= "; " & valor_alinea & " » " & desc_alinea
                                    End If
                                End If
                            End If

                            ' The secondary grade line is loaded only when the grade row links to
                            ' one. Without that link, notaCF, notaCFporValores and notaCalculada
                            ' keep their previous values for this discipline.
                            If pkLinhaMatNota <> 0 Then
                                Dim notaCE As Integer

                                Dim linhaMatriculaNota As LinhaMatriculaNotasSecundario = New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, pkLinhaMatNota)

                                ' Without mostraCIFNegativo, a CIF of 9 or less leaves the cell at
                                ' "--", while 12 shows "12". A CIF of 0 becomes "0" here and is
                                ' turned into "--" when the row is built.
                                If mostraCIFNegativo Then
                                    notaCFporValores = If(linhaMatriculaNota.Nota_Cif = 0, "0", linhaMatriculaNota.Nota_Cif.ToString())
                                Else
                                    'se a cif for netre 0 e 9 não é imprimida
                                    If linhaMatriculaNota.Nota_Cif > 9 Then
                                        notaCFporValores = If(linhaMatriculaNota.Nota_Cif = 0, "0", linhaMatriculaNota.Nota_Cif.ToString())
                                    End If
                                End If

                                ' NF uses NotaCF unless it is "0" or empty. Otherwise it falls
                                ' back to a numeric Nota_Cfd other than "0", and stays "--" when
                                ' neither applies.
                                notaCF = If(linhaMatriculaNota.NotaCF <> "0" AndAlso linhaMatriculaNota.NotaCF <> "", linhaMatriculaNota.NotaCF, "--")
                                If notaCF = "--" AndAlso IsNumeric(linhaMatriculaNota.Nota_Cfd) Then 'Só apresentar nota CFD caso não tenha nota NC
                                    notaCF = If(linhaMatriculaNota.Nota_Cfd = "0", "--", linhaMatriculaNota.Nota_Cfd)
                                End If
                                notaCE = 0

                                ' For all phases, the higher of the two exam grades is taken, and
                                ' a tie picks phase 2. The comparison always uses the Nota_Ce
                                ' fields, even when notasEmPontos returns the points fields. For
                                ' example, 13 against 15 gives the phase-2 value.
                                Select Case fase
                                    Case FaseS03Ex.Todas
                                        If linhaMatriculaNota.Nota_Ce_1_1 > linhaMatriculaNota.Nota_Ce_2 Then
                                            notaCE = If(notasEmPontos, linhaMatriculaNota.Nota_CE1_Pontos, linhaMatriculaNota.Nota_Ce_1_1)
                                        Else
                                            notaCE = If(notasEmPontos, linhaMatriculaNota.Nota_CE2_Pontos, linhaMatriculaNota.Nota_Ce_2)
                                        End If

                                    ' A single phase hides CIF and NF and shows only that phase's
                                    ' exam value. Any other enum value leaves notaCE at 0.
                                    Case Else
                                        notaCFporValores = "--"
                                        notaCF = "--"
                                        If fase = FaseS03Ex.Fase1 Then
                                            notaCE = If(notasEmPontos, linhaMatriculaNota.Nota_CE1_Pontos, linhaMatriculaNota.Nota_Ce_1_1)
                                        ElseIf fase = FaseS03Ex.Fase2 Then
                                            notaCE = If(notasEmPontos, linhaMatriculaNota.Nota_CE2_Pontos, linhaMatriculaNota.Nota_Ce_2)
                                        End If

                                End Select
                                ' With no NotaCF, EX shows notaCE directly when an exam record
                                ' exists. Otherwise it passes notaCE through
                                ' UTILS.IfZeroReturnEmptyValue first.
                                If linhaMatriculaNota.NotaCF = "0" OrElse linhaMatriculaNota.NotaCF = "" Then
                                    notaCalculada = If(linhaMatriculaNota.TemRegistoExame, notaCE.ToString(), UTILS.IfZeroReturnEmptyValue(notaCE.ToString()))
                                Else
                                    'verifica se tem exame
                                    Dim ANO As Boolean = False
                                    ' ANO set to True makes EX show notaCE unconditionally, even
                                    ' when it is 0. In recent years a fixed set of disciplines of
                                    ' type 1 in class year 16 forces it. Otherwise the
                                    ' prior-qualification grade is matched by discipline and type,
                                    ' then by discipline and option group, and its Exame12Ano or
                                    ' Exame11Ano flag is read depending on whether the class year
                                    ' is 16.
                                    If anoLectivo >= 2023 Then
                                        'Se for em EV 2023/24 (tipoDisc=1) e for a 11ºComp.Estética (Disc 1019) ou 11ºMetodologia de Gestão (Disc1022)
                                        'ou for em PF 2023/24 e for a 11ºMatemática A (Disc 168) ou 11ºCód/Programação (Disc 379)
                                        If IsIn(DT.PK_Disciplina, 168, 379, 1019, 1022) And fkTipoDisc = 1 And T.Fk_Ano = 16 Then
                                            ANO = True
                                        Else
                                            Dim AlunoSecunarioNota_ = listaHabilitacoesSecundarioNotas.FirstOrDefault(Function(x) x.Fk_Disciplina = DT.PK_Disciplina AndAlso x.Fk_TipoDisciplina = fkTipoDisc AndAlso fkTipoDisc <> 4)
                                            If AlunoSecunarioNota_ Is Nothing Then
                                                AlunoSecunarioNota_ = listaHabilitacoesSecundarioNotas.FirstOrDefault(Function(x) x.Fk_Disciplina = DT.PK_Disciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = DT.FK_GrupoOpcaoDisciplinar AndAlso x.Fk_TipoDisciplina <> 4)
                                            End If

                                            If AlunoSecunarioNota_ IsNot Nothing Then
                                                If T.Fk_Ano = 16 Then
                                                    ANO = AlunoSecunarioNota_.Exame12Ano
                                                Else
                                                    ANO = AlunoSecunarioNota_.Exame11Ano
                                                End If
                                            End If
                                        End If

                                    Else
                                        'Em PF matematica A tipodisc=3, para qualquer grupo e no 12ºano serão 168 e 379
                                        If ((DT.PK_Disciplina = 168 Or fkTipoDisc = 3)) And T.Fk_Ano = 16 Then ANO = True
                                        '11ºCIênciasNaturais=379 tipo disc=1  no 12ºano
                                        If DT.PK_Disciplina = 379 And fkTipoDisc = 1 And T.Fk_Ano = 16 Then ANO = True
                                        '11ºComp.Estética=1019 tipoaulas , no 12ºano
                                        If DT.PK_Disciplina = 1019 And fkTipoDisc = 1 And T.Fk_Ano = 16 Then ANO = True
                                        '11ºMetodologia de Gestão=1022 tipoaulas , no 12ºano
                                        If DT.PK_Disciplina = 1022 And fkTipoDisc = 1 And T.Fk_Ano = 16 Then ANO = True
                                    End If

                                    'Plano Cultural e Artístico - disciplina 185
                                    Dim AlunoSecunarioNota__ = listaHabilitacoesSecundarioNotas.FirstOrDefault(Function(x) x.Fk_Disciplina = 185)
                                    ' In class year 15, type 4 always sets ANO. Discipline 185
                                    ' sets it only when its qualification grade has Exame11Ano.
                                    ' When neither applies, ANO keeps the value decided above.
                                    If (fkTipoDisc = 4 OrElse DT.PK_Disciplina = 185) AndAlso T.Fk_Ano = 15 Then
                                        If AlunoSecunarioNota__ IsNot Nothing AndAlso AlunoSecunarioNota__.Exame11Ano Then ANO = True Else If fkTipoDisc = 4 Then ANO = True
                                    End If

                                    If ANO Then
                                        notaCalculada = notaCE.ToString()
                                    Else
                                        notaCalculada = If(linhaMatriculaNota.TemRegistoExame, notaCE.ToString(), UTILS.IfZeroReturnEmptyValue(notaCE.ToString()))
                                    End If
                                End If
                            End If
                            ' Empty text or "-1" from the exam calculation is shown as "--".
                            If String.IsNullOrWhiteSpace(notaCalculada) OrElse notaCalculada = "-1" Then notaCalculada = "--"

                            ' This outcome block runs only for discipline type 1, using the grade
                            ' row's Fk_Avaliacao. Each outcome sets the AV concept and adds its
                            ' legend entry once.
                            Select Case fkTipoDisc
                                Case 1:
                                    Select Case UTILS.TryGetValue(Of Integer)(n("Fk_Avaliacao"), 0)
                                        Case 1:
                                            ConceitoInterno = "P"
                                            If Not legendaAverbamentos.Contains("P - Progride;") Then
                                                legendaAverbamentos.Add("P - Progride;")
                                            End If
                                            notaCFporValores = "--"
                                        Case 2:
                                            ' Outcome 2 starts as NP and becomes SP when the
                                            ' discipline is limited to certain years (soEstaNoAno
                                            ' > 0) and the CF grade is 6 to 9. For example, CF "8"
                                            ' gives SP and CF "11" stays NP. A non-numeric CF
                                            ' counts as 0.
                                            Dim d As Double = If(IsNumeric(MEDIA_INTEIRO), UTILS.CDouble(MEDIA_INTEIRO), 0)
                                            Dim soEstaNoAno As Integer = New SecundarioService().DaListaAnosQueDisciplinaSoEstaNoCurso(T.Pk_Turma, DT.PK_Disciplina)
                                            ConceitoInterno = "NP"
                                            If soEstaNoAno > 0 Then
                                                If (soEstaNoAno = 2) Then
                                                    If IsIn(d, 6, 7, 8, 9) Then ConceitoInterno = "SP"
                                                Else
                                                    If IsIn(d, 6, 7, 8, 9) Then ConceitoInterno = "SP"
                                                End If
                                            End If

                                            Dim _HS As GalmelioDal.DALIDENT.HabilitacoesSecundarioNota = Nothing

                                            If alunoSecundario IsNot Nothing Then
                                                _HS = New SubSonic.Select() _
                                              .From(Of GalmelioDal.DALIDENT.HabilitacoesSecundarioNota)() _
                                              .Where(GalmelioDal.DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(alunoSecundario.Pk_HabilitacoesSecundario) _
                                              .And(GalmelioDal.DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(DT.PK_Disciplina) _
                                              .And(GalmelioDal.DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(DT.FK_GrupoOpcaoDisciplinar) _
                                              .ExecuteSingle(Of GalmelioDal.DALIDENT.HabilitacoesSecundarioNota)()
                                            End If

                                            ' When the curriculum lookup returns no years, a
                                            ' previous-year grade below 10 together with a current
                                            ' grade below 10 forces NP back over SP. For example,
                                            ' in year 15 with Nota10Ano 9 and d 8 the result is
                                            ' NP.
                                            If _HS IsNot Nothing Then
                                                Dim lAnosSoEstaNoAno As List(Of Integer) = New SecundarioService().DaListaAnosQueDisciplinaNaoTem(alunoSecundario.Fk_Curriculo, _HS.Fk_Disciplina, _HS.Fk_TipoDisciplina)
                                                If lAnosSoEstaNoAno.Count = 0 Then
                                                    Dim turmaAtual = New Turma(pkTurma)
                                                    If turmaAtual.Fk_Ano = 15 Then
                                                        If UTILS.CDouble(_HS.Nota10Ano) < 10 AndAlso d < 10 Then
                                                            ConceitoInterno = "NP"
                                                        End If
                                                    ElseIf turmaAtual.Fk_Ano = 16 Then
                                                        If UTILS.CDouble(_HS.Nota11Ano) < 10 AndAlso d < 10 Then
                                                            ConceitoInterno = "NP"
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' Outcome 2 always adds both the NP and the SP legend
                                            ' entries, whichever concept was chosen.
                                            If Not legendaAverbamentos.Contains("NP - Não Progride;") Then
                                                legendaAverbamentos.Add("NP - Não Progride;")
                                            End If
                                            If Not legendaAverbamentos.Contains("SP - Situação Pendente;") Then
                                                legendaAverbamentos.Add("SP - Situação Pendente;")
                                            End If

                                            ' Unless comCifPositivosNasReprov is set, a type 1
                                            ' student who does not progress gets no CIF shown.
                                            If Not comCifPositivosNasReprov Then
                                                notaCFporValores = "--"
                                            End If
                                        Case 3:
                                            ConceitoInterno = "A"
                                            If Not legendaAverbamentos.Contains("A - Aprovado;") Then
                                                legendaAverbamentos.Add("A - Aprovado;")
                                            End If
                                        Case 4:
                                            'se tiver nota superior a 9 supoe-se que está anulado
                                            If ((IsNumeric(notaCFporValores) AndAlso UTILS.CDouble(notaCFporValores) > 9) And (UTILS.CDouble(MEDIA_INTEIRO) < 8)) AndAlso Not comCifPositivosNasReprov Then
                                                notaCFporValores = "--"
                                            End If

                                            ConceitoInterno = "NA"
                                            If Not legendaAverbamentos.Contains("NA - Não Aprovado;") Then
                                                legendaAverbamentos.Add("NA - Não Aprovado;")
                                            End If

                                        Case 5:
                                            ConceitoInterno = "AE"
                                            If Not legendaAverbamentos.Contains("AE - Admitido a Exame;") Then
                                                legendaAverbamentos.Add("AE - Admitido a Exame;")
                                            End If
                                    End Select
                                Case Else

                            End Select
                            ' This applies to every subject type and overwrites any
                            ' ConceitoInterno set above, except the NP or SP of a type 1 outcome of 2.
                            Select Case UTILS.TryGetValue(Of Integer)(n("Fk_Avaliacao"), 0)
                                ' The legend strings here must match those above exactly, because
                                ' Contains on legendaAverbamentos is the only thing that keeps
                                ' each entry once.
                                Case 1:
                                    ConceitoInterno = "P"
                                    If Not legendaAverbamentos.Contains("P - Progride;") Then
                                        legendaAverbamentos.Add("P - Progride;")
                                    End If
                                Case 2:
                                    If fkTipoDisc <> 1 Then ConceitoInterno = "NP"
                                    If Not legendaAverbamentos.Contains("NP - Não Progride;") Then
                                        legendaAverbamentos.Add("NP - Não Progride;")
                                    End If
                                Case 3:
                                    ConceitoInterno = "A"
                                    If Not legendaAverbamentos.Contains("A - Aprovado;") Then
                                        legendaAverbamentos.Add("A - Aprovado;")
                                    End If
                                Case 4:
                                    ConceitoInterno = "NA"
                                    If Not legendaAverbamentos.Contains("NA - Não Aprovado;") Then
                                        legendaAverbamentos.Add("NA - Não Aprovado;")
                                    End If
                                Case 5:
                                    ConceitoInterno = "AE"
                                    If Not legendaAverbamentos.Contains("AE - Admitido a Exame;") Then
                                        legendaAverbamentos.Add("AE - Admitido a Exame;")
                                    End If
                            End Select
                        Next

                    End If
                    ' A not-evaluated student shows "--" in CF whatever status code or grade was
                    ' found.
                    If m_c_as_n_av_ex <> "" Then MEDIA_INTEIRO = "--"
                    'Português=11
                    If DT.PK_Disciplina = 11 Then
                        notaCFporValores = MEDIA_INTEIRO
                    End If

                    ' Totals of zero are shown as "--" rather than 0.
                    Alunorow.Add(If(TotalFaltasJustificadas = 0, "--", TotalFaltasJustificadas.ToString()))
                    Alunorow.Add(If(TotalFaltasInjustidicadas = 0, "--", TotalFaltasInjustidicadas.ToString()))

                    Alunorow.Add(MEDIA_INTEIRO)
                    ' A CIF of "0", whether from the grade line or copied from CF, is shown as
                    ' "--".
                    Alunorow.Add(If(notaCFporValores = "0", "--", notaCFporValores))
                    Alunorow.Add(ConceitoInterno)
                    Alunorow.Add(notaCF)
                    Alunorow.Add(notaCalculada)
                Next

                'se excluido por faltas
                Dim data_ As Date = r.Try("DataSituacao", New Date(1900, 1, 1))
                Dim SITUACAO As String = ""
                Dim idSituacao As Integer = CInt(r("IDSituacao"))
                ' Situations other than 1 and 8 show the abbreviation and the situation date. The
                ' date defaults to the first day of 1900 when missing.
                If Not IsIn(idSituacao, 1, 8) Then SITUACAO = SITUACOES(idSituacao).Abreviatura & " - " & data_

                ' When the configuration asks for it, situation 4 for a student under 18 on the
                ' situation date is shown as "RF - " with a zero-padded date. For example, a
                ' student aged 17 on that date shows RF.
                If cfgImportacao.VerificaRF And idSituacao = 4 Then
                    Dim idade = New GLOBAL_.UtilService().CalculaIdade(Processo.Nascimento, data_)
                    If idade < 18 Then
                        SITUACAO = "RF - " & data_.To_ddmmyyyy_ZeroPadded()
                    End If
                End If

                ' Situation 11 dated before dataTermo drops the student from the table entirely.
                ' Legend entries already collected from that student's grades stay in the shared
                ' legends.
                If idSituacao = 11 AndAlso r.Try("DataSituacao", New Date(1900, 1, 1)) < dataTermo.Date Then Continue For

                ' A situation dated after its cutoff is cleared. For situation 4 this happens only
                ' in periods 1 and 2, against maxDataSituacaoEF, and for all others against
                ' dataTermo. The default date never passes either cutoff, so that text is kept.
                If IsDate(data_) Then
                    If idSituacao = 4 Then
                        If IsIn(periodo, 1, 2) AndAlso maxDataSituacaoEF < data_ Then SITUACAO = ""
                    Else
                        If dataTermo < data_ Then SITUACAO = ""
                    End If
                End If

                ' Outside situations 4, 3, 2 and 7, the evaluation linked through idAvaliacao may
                ' replace the situation text. The three flags are applied in order, so a later one
                ' can overwrite an earlier one. semAverbPositivos skips ids 1 and 3, and
                ' semAverNegativos skips ids 2, 4 and 5.
                If Not {4, 3, 2, 7}.Contains(idSituacao) Then
                    'averbamentos new
                    Dim avaliacao As AvaliacaoMatricula = Avaliacoes.Find(Function(a) a.Pk_AvaliacaoMatricula = idAvaliacao)

                    If comAverb Then If avaliacao IsNot Nothing Then SITUACAO = avaliacao.Avaliacao
                    If semAverbPositivos Then If avaliacao IsNot Nothing Then If Not {1, 3}.Contains(avaliacao.Pk_AvaliacaoMatricula) Then SITUACAO = avaliacao.Avaliacao
                    If semAverNegativos Then If avaliacao IsNot Nothing Then If Not {2, 4, 5}.Contains(avaliacao.Pk_AvaliacaoMatricula) Then SITUACAO = avaliacao.Avaliacao
                End If
                ' The not-evaluated reason has the last word over any situation or evaluation
                ' text.
                If m_c_as_n_av_ex <> "" Then SITUACAO = m_c_as_n_av_ex
                Alunorow.Add(SITUACAO)
                Alunorow.Add(Processo.NumeroProcesso.ToString)
                ' Alineas and LegendaNotas start empty, and LegendaAverbamentos gets no value
                ' here. All three are filled after every student is processed.
                Alunorow.Add("")
                Alunorow.Add("")
                RTBL.Rows.Add(Alunorow.ToArray())
            End If
        Next
        RTBL.AcceptChanges()

        ' The legends are complete only once the last student has been processed, so the same full
        ' text is written onto every row.
        For Each ar As DataRow In RTBL.Rows
            ar("Alineas") = descAlineas
            ar("LegendaNotas") = legendaNotas
            ar("LegendaAverbamentos") = String.Join(" ", legendaAverbamentos)
            ar.AcceptChanges()
        Next
        ' Alphabetical order uses Nome. Otherwise the table sorts by Num_Processo or
        ' Num_Matricula, the latter holding the order number (or the process number when
        ' ordemProcesso is set).
        Dim ordem_Select = "Nome"
        If ordenarAlfa = False Then
            ordem_Select = If(ordemProcesso = True, "Num_Processo", "Num_Matricula")
        End If
        Return GLOBAL_.UtilService.SortDT(Of Integer)(RTBL, ordem_Select, True)
    End Function

End Class
End Namespace
