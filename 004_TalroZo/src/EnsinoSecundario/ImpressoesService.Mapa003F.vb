' Builds the data table behind a secondary-level class grade sheet for one period, with one row
' per enrolment in the class. Each row holds the student's number, formatted name and five cells
' per discipline (two absence counts, grade, CIF value and evaluation label), followed by a
' situation or mention text, the process number, two legend columns and optionally PAT. Enrolments
' come from one grouped SQL query, and absences, grades, situations, names and evaluations are
' then fetched in bulk before the per-student loop. Each discipline cell is therefore resolved
' mostly through in-memory DataTable filters and dictionary lookups. Legends for non-numeric
' grades and alíneas build up across all students and are copied into every row at the end, just
' before sorting.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoVocacional
Imports System.Linq
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoSecundario
Partial Public Class ImpressoesService
  ''' <summary>
  ''' Devolve os dados para imprimir consoante a disciplina
  ''' </summary>
  ''' <param name="pkTurma">Identificador único da Turma</param>
  ''' <param name="periodo">1 | 2 | 3</param>
  Public Function ImprimirMapa003F(pkTurma As Integer, periodo As Integer, dataInicio As Date,
                                   dataTermo As Date, maxDataSituacaoEF As Date, lDisciplinas As List(Of DTODisciplinasTurma),
                                   ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, soMatriculados As Boolean,
                                   comAverb As Boolean, semAverb As Boolean, semAverbPositivos As Boolean, semAverNegativos As Boolean,
                                   eTecnologico As Boolean, comCifPositivosNasReprov As Boolean, formatoNome As FormatoNomeAluno,
                                   mostraFaltasSeExcuidoPorFaltas As Boolean, mostraCIFNegativo As Boolean) As DataTable

    Dim uService As New GLOBAL_.UtilService
    Dim MatriculasServ = New EnsinoBasico.MatriculasNovoLayoutService
    Dim matService = New MatriculasService
    Dim faltasServ As New FaltasService
    Dim EBA As New EnsinoBasico.UtilService 'Nome despropositado para poder ser usconfundido com UtilService MAT

    Dim DTo As DataTable
    ' These lists and both legend strings are shared by the whole class, not reset per student, so
    ' each distinct alínea or non-numeric grade appears once in the final legend.
    Dim pkAlineasEncontradas As New List(Of Integer) 'Guardar as Alineas para não as repetir
    Dim Str_alineas As String = "" 'Usado para concatenar as alineas da disciplina
    Dim pkNotasEncontradas As New List(Of String) 'Guardar as Notas para não as repetir
    Dim str_notas As String = "" 'Usado para concatenar as notas da disciplina
    Dim result As New DataTable
    result.Columns.Add("Num_Matricula", GetType(String))
    result.Columns.Add("Nome", GetType(String))

    ' Each discipline adds five columns in a fixed order that the per-student loop must follow
    ' when filling rData. For example, 3 disciplines give 2 + 15 + 4 columns, or 22 when
    ' eTecnologico adds PAT.
    Dim nr As Integer = lDisciplinas.Count
    For i = 1 To nr
      result.Columns.Add("FJ" & i, GetType(String))
      result.Columns.Add("FI" & i, GetType(String))
      result.Columns.Add("CF" & i, GetType(String))
      result.Columns.Add("CIF" & i, GetType(String))
      result.Columns.Add("AV" & i, GetType(String))
    Next

    ' The trailing columns must stay in this order because rows are added positionally from
    ' rData.ToArray().
    result.Columns.Add("Averbamentos", GetType(String))
    result.Columns.Add("Num_Processo", GetType(Int32))
    result.Columns.Add("Alineas", GetType(String))
    result.Columns.Add("LegendaNotas", GetType(String))
    If eTecnologico Then result.Columns.Add("PAT", GetType(Int32))

    result.AcceptChanges()

    ' The grouping includes line-level columns (Transita, IDSituacaoMatricula and the offer's
    ' class), so one enrolment can return several rows. The loop below keeps only the first row
    ' per PK_Matricula.
    Dim strQuery As String = DB.Select(
      New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", SubSonic.AggregateFunction.GroupBy),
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
      New SubSonic.Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", SubSonic.AggregateFunction.GroupBy)) _
      .From(Matricula.Schema) _
      .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
      .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
      .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
      .BuildSqlStatement

    ' The class filter goes in a HAVING clause appended to the built statement, so it applies to
    ' the grouped OfertaCurricular.Fk_Turma value and is passed as the @pkTurma parameter.
    strQuery = String.Concat(strQuery, " HAVING ", OfertaCurricular.Fk_TurmaColumn.QualifiedName, " = @pkTurma")

    'Apenas matriculados
    If soMatriculados Then
      ' Each extra condition is joined with AND onto the HAVING clause. Line situation 9 is
      ' excluded whether or not soMatriculados is set.
      strQuery = String.Concat(strQuery, " AND ", LinhaMatricula.Columns.Fk_SituacaoMatricula, " IN (1, 8)")
    End If

    strQuery = String.Concat(strQuery, " AND ", LinhaMatricula.Columns.Fk_SituacaoMatricula, " <> 9")
    Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strQuery,
                   SQL.Parameter(Of Integer)("pkTurma", pkTurma))

    ' The two discipline lists are built in lDisciplinas order and feed the bulk queries. The
    ' distinct enrolment list drives every later lookup.
    Dim list_PkMatricula = dt.Distinct(Of Integer)("PK_Matricula").ToList()
    Dim list_PkDisciplina = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList()
    Dim list_PkOfertaCurricular = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList()

    '---------------------------------------------------------------------------------------

    'Aluno
    Dim lIdentAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno)
    lIdentAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(Of Integer)("IDAluno"))
    'Pk SituacaoMatricula/OfertaCurricular
    Dim hashSituacoesVal = MatriculasServ.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(list_PkMatricula, list_PkOfertaCurricular, 1)

    ' Absences and grades for all enrolments and disciplines are loaded once here and filtered per
    ' cell with DataTable.Select, which avoids one query per student per discipline.
    Dim dtNumeroFaltas As DataTable = faltasServ.DaListaNumeroFaltasPorPeriodoSecundario(list_PkMatricula, dataInicio, dataTermo, lDisciplinas, periodo, pkTurma, False)
    Dim dtNotasETodasAlineas As DataTable = matService.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(list_PkDisciplina, list_PkMatricula, periodo, pkTurma)

    '----------------------------------------------------------------------------------
    Dim hashSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula)
    hashSituacao = EnsinoBasico.UtilService.HashSituacao(dt.Distinct(Of Integer)("IDSituacao"))

    ' Formatted names are keyed by student identifier and looked up with aluno.Pk_IdentAluno when
    ' the row is built.
    Dim hashNomeAluno2 As Dictionary(Of Integer, String) = GLOBAL_.AlunoService.GetNomeAlunoFormatado(lIdentAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)

    Dim configEscola As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

    ' Holds the overall evaluation of each enrolment in this class. Its Fk_AvaliacaoMatricula
    ' becomes pkAvaliacao, which affects the "SP" label and the mention text.
    Dim lAvalMatTur As List(Of AvaliacaoMatriculaTurma) = DB.Select().From(AvaliacaoMatriculaTurma.Schema).Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(list_PkMatricula).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection)().GetList()
    ' Loads every AvaliacaoMatricula record so the mention text can be found in memory by its key.
    Dim lAvalMat As List(Of AvaliacaoMatricula) = New AvaliacaoMatriculaCollection().Load().GetList()
    Dim lMatsADescontar As New List(Of Integer)
    For Each dr As DataRow In dt.Rows
      With dr
        Dim pkMatricula As Integer = .Item("PK_Matricula")

        ' Skips repeated rows produced by the grouped query, so each enrolment yields at most one
        ' output row.
        If lMatsADescontar.Contains(pkMatricula) Then
          Continue For
        Else
          lMatsADescontar.Add(pkMatricula)
        End If

        ' Indexed directly, which assumes DaIdentAlunos returned an entry for every IDAluno in the
        ' query result.
        Dim aluno As DALIDENT.IdentAluno = lIdentAlunos(CInt(.Item("IDAluno")))
        Dim rData As New List(Of String)

        ' The displayed number defaults to the class order number ("0" if missing). It is replaced
        ' when the enrolment's lowest class differs from this one, and again when ordemProcesso
        ' asks for the process number.
        Dim strNumero = uService.TryGetValue(Of String)(.Item("NumeroOrdem"), "0")
        Dim tma As Integer = uService.TryGetValue(Of Integer)(.Item("TurmaNaMatricula"), 0)

        'Caso o aluno tenha mudado de turma, buscar o seu número à turma de origem
        If Not pkTurma = tma Then
          Dim Matricula_Extra As MatriculaSecundarioExtra = DB.Select().From(MatriculaSecundarioExtra.Schema).
            Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
            And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).
            ExecuteSingle(Of MatriculaSecundarioExtra)()
          ' Reset before the lookup so that a student with no numbering record for this class
          ' shows "0" rather than the order number from another class.
          strNumero = "0"
          If Not Matricula_Extra Is Nothing Then strNumero = Matricula_Extra.Numeracao.ToString
        End If

        If ordemProcesso Then
          strNumero = aluno.NumeroProcesso.ToString()
        End If

        rData.Add(strNumero)
        rData.Add(hashNomeAluno2(aluno.Pk_IdentAluno))

        Dim nSujeitoAval As String = ""
        'Se não sujeito a avaliação, buscar o texto explicativo
        If uService.TryGetValue(Of Boolean)(.Item("NaoAvaliacao"), False) Then
          Dim motivNAV As New MotivoNaoSujeitoAvaliacao(uService.TryGetValue(Of Integer)(.Item("IDNaoAval"), 0))
          nSujeitoAval = motivNAV.Motivo
        End If

        Dim pkAvaliacao As Integer = 0
        Dim avalMatTur As AvaliacaoMatriculaTurma = lAvalMatTur.Find(Function(x) x.Fk_Matricula = pkMatricula)
        If Not avalMatTur Is Nothing Then
          pkAvaliacao = avalMatTur.Fk_AvaliacaoMatricula
        End If

        ' Only an active HabilitacoesSecundario record is used. It supplies PAT and the prior-year
        ' grades checked under the "NP" rule.
        Dim hAcademicas As DALIDENT.HabilitacoesSecundario = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno).
          And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
        Dim PAT As Integer = 0
        If Not hAcademicas Is Nothing Then
          ' Pat goes through CDouble and is then narrowed into an Integer.
          PAT = uService.CDouble(hAcademicas.Pat)
        End If

        For Each dr2 As DTODisciplinasTurma In lDisciplinas

          Dim fk_TipoDisciplina As Integer = 0
          ' Loaded by curriculum matrix. A zero primary key means no correspondence was found, so
          ' fk_TipoDisciplina stays 0 and the absence and grade filters match type 0.
          Dim correspondenciaTipoDisciplinaSecundario As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, dr2.FK_MatrizCurricular)

          If Not correspondenciaTipoDisciplinaSecundario Is Nothing Then
            If correspondenciaTipoDisciplinaSecundario.Pk_CorrespondenciaTipoDisciplina <> 0 Then
              fk_TipoDisciplina = correspondenciaTipoDisciplinaSecundario.Fk_TipoDisciplina
            End If
          End If

          Dim valNota As String = "--"
          Dim numFA As Integer = 0
          Dim numFAD As Integer = 0
          Dim sitMat As Integer = 0
          Dim valCF As String = "--"
          Dim notAval As String = "--"
          Dim bValido As Boolean = False
          Dim pkKey As String = pkMatricula & "#" & dr2.FK_OfertaCurricular

          ' A situation only counts when it has a date on or before the relevant cutoff. Code 4
          ' uses maxDataSituacaoEF and every other code uses dataTermo. For example, code 4 dated
          ' 10 March with a cutoff of 15 March is valid; dated 20 March it is not, and the cell
          ' falls through to normal grade processing.
          If hashSituacoesVal.ContainsKey(pkKey) Then
            sitMat = hashSituacoesVal(pkKey)(0)
            If IsDate(hashSituacoesVal(pkKey)(1)) Then
              Dim dataSituacao As Date = hashSituacoesVal(pkKey)(1)
              If sitMat = 4 Then
                If maxDataSituacaoEF >= dataSituacao Then
                  bValido = True
                End If
              Else
                If dataTermo >= dataSituacao Then
                  bValido = True
                End If
              End If

            End If

          End If

          ' A valid situation replaces the grade with its abbreviation. Only code 4 can still
          ' count absences, and only when mostraFaltasSeExcuidoPorFaltas is set.
          If sitMat = 5 And bValido Then
            valNota = "NF"
          ElseIf sitMat = 4 And bValido Then
            valNota = "EF"
            If mostraFaltasSeExcuidoPorFaltas Then
              Dim filterTipo = "Fk_Matricula = " & pkMatricula & " AND Fk_Disciplina = " & dr2.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & dr2.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & fk_TipoDisciplina
              Dim filtr As String = filterTipo & " AND Fk_TipoDisciplina = " & fk_TipoDisciplina
              ' Absence types 1 and 3 are summed into numFAD and type 4 into numFA. Other types
              ' are ignored.
              For Each row As DataRow In dtNumeroFaltas.Select(filtr)
                Dim valor = uService.TryGetValue(Of Integer)(row("Faltas"), 0)
                Select Case uService.TryGetValue(Of Integer)(row("Fk_TipoFalta"), 0)
                  Case 1 : numFAD += valor
                  Case 3 : numFAD += valor
                  Case 4 : numFA += valor
                End Select
              Next
            End If
          ElseIf sitMat = 2 And bValido Then 'anulação matricula
            valNota = "AM"
          ElseIf sitMat = 3 And bValido Then 'transferido
            valNota = "TR"
          ElseIf sitMat = 9 And bValido Then 'anulação matricula
            valNota = "AS"
          ElseIf sitMat = 7 And bValido Then 'Transferido efa
            valNota = "MT"
          ElseIf sitMat = 10 And bValido Then 'AB
            valNota = "AB"
          ElseIf sitMat = 11 And bValido Then 'Falecido
            valNota = "F"
          Else 'Processamento faltas/notas para alunos de outras situações EF/: NF/:INT/:AS/RF/:AND/:DAL
            Dim filterTipo = "Fk_Matricula = " & pkMatricula & " AND Fk_Disciplina = " & dr2.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & dr2.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & fk_TipoDisciplina
            Dim filtr As String = filterTipo & " AND Fk_TipoDisciplina = " & fk_TipoDisciplina
            For Each row As DataRow In dtNumeroFaltas.Select(filtr)
              Dim valor = uService.TryGetValue(Of Integer)(row("Faltas"), 0)
              Select Case uService.TryGetValue(Of Integer)(row("Fk_TipoFalta"), 0)
                Case 1 : numFAD += valor
                Case 3 : numFAD += valor
                Case 4 : numFA += valor
              End Select
            Next
            'Nota da disciplina
            For Each row As DataRow In dtNotasETodasAlineas.Select(filterTipo)

              Dim notaValor As String = DataRows.Try(row, "ValorNota")
              Dim pkAlinea As Integer = uService.TryGetValue(Of Integer)(row("Fk_Alinea"), 0)
              Dim pkNota As Integer = uService.TryGetValue(Of Integer)(row("PK_LinhaMatriculaNota"), 0)

              'Normal
              If Not notaValor = "" Then
                Dim descNota As String = uService.TryGetValue(Of String)(row("DescricaoNota"), "")
                valNota = notaValor
                ' Non-numeric grades are added to the shared legend as "value - description", once
                ' per distinct value.
                If Not IsNumeric(notaValor) Then
                  If Not pkNotasEncontradas.Contains(notaValor) Then
                    If str_notas = "" Then
                      str_notas = String.Concat(notaValor, " - ", descNota)
                    Else
                      str_notas = String.Concat(str_notas, "; ", notaValor, " - ", descNota)
                    End If
                  End If
                  pkNotasEncontradas.Add(notaValor)
                End If

                'Smart
              ElseIf Not pkAlinea = 0 Then
                Dim valorAlinea As String = uService.TryGetValue(Of String)(row("ValorAlinea"), "")
                Dim descAlinea As String = uService.TryGetValue(Of String)(row("DescricaoAlinea"), "")
                valNota = valorAlinea
                If Not pkAlineasEncontradas.Contains(pkAlinea) Then
                  pkAlineasEncontradas.Add(pkAlinea)
                  If Trim(Str_alineas) = "" Then
                    Str_alineas = String.Concat(valorAlinea, " » ", descAlinea)
                  Else
                    Str_alineas = String.Concat(Str_alineas, "; ", valorAlinea, " » ", descAlinea)
                  End If
                End If
              End If

              If Not pkNota = 0 Then
                Dim nota As New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, pkNota)

                If mostraCIFNegativo Then
                  valCF = If(nota.Nota_Cif = 0, "0", nota.Nota_Cif.ToString)
                Else
                  If nota.Nota_Cif > 9 Then
                    valCF = If(nota.Nota_Cif = 0, "0", nota.Nota_Cif.ToString)
                  End If
                End If

                Select Case nota.Fk_Avaliacao
                  Case 1 'Positiva
                    notAval = "P"
                    valCF = "--"
                  Case 2 'ne Positiva
                    ' "SP" requires an overall evaluation of 5 and a numeric grade above 7. For
                    ' example, grade 8 gives "SP" and grade 7 gives "NP". A non-numeric grade
                    ' counts as 0.
                    Dim valNum As Double = If(IsNumeric(valNota), uService.CDouble(valNota), 0)
                    notAval = If(pkAvaliacao = 5 And valNum > 7, "SP", "NP")
                    If Not hAcademicas Is Nothing Then
                      Dim habilitacoesSecund = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema).
                        Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(hAcademicas.Pk_HabilitacoesSecundario).
                        And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(dr2.PK_Disciplina).
                        And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(dr2.FK_GrupoOpcaoDisciplinar).
                        ExecuteSingle(Of DALIDENT.HabilitacoesSecundarioNota)()
                      If Not habilitacoesSecund Is Nothing Then
                        Dim listaAnos = New SecundarioService().DaListaAnosQueDisciplinaNaoTem(hAcademicas.Fk_Curriculo, habilitacoesSecund.Fk_Disciplina, habilitacoesSecund.Fk_TipoDisciplina)
                        ' The prior-year check runs only when DaListaAnosQueDisciplinaNaoTem
                        ' returns no years. The class year decides whether Nota10Ano or Nota11Ano
                        ' is compared. For example, a prior grade of "8" and a current grade of 9
                        ' force "NP".
                        If listaAnos.Count = 0 Then
                          Dim turmaActual As New Turma(pkTurma)
                          If turmaActual.Fk_Ano = 15 Then
                            If Not habilitacoesSecund.Nota10Ano.IsIn("E", "E)") And uService.CDouble(habilitacoesSecund.Nota10Ano) < 10 And valNum < 10 Then
                              notAval = "NP"
                            End If
                          ElseIf turmaActual.Fk_Ano = 16 Then
                            If Not habilitacoesSecund.Nota11Ano.IsIn("E", "E)") And uService.CDouble(habilitacoesSecund.Nota11Ano) < 10 And valNum < 10 Then
                              notAval = "NP"
                            End If
                          End If
                        End If
                      End If
                    End If

                    If Not comCifPositivosNasReprov Then
                      valCF = "--"
                    End If
                  Case 3 'Anulada
                    notAval = "A"
                  Case 4 'Não avaliada
                    notAval = "NA"
                    ' For "NA", a CIF above 9 is hidden when the current grade is below 8, unless
                    ' comCifPositivosNasReprov is set.
                    If (IsNumeric(valCF) AndAlso uService.CDouble(valCF) > 9 And uService.CDouble(valNota) < 8 And Not comCifPositivosNasReprov) Then
                      valCF = "--"
                    End If
                  Case 5 'Ausência por Displicência
                    notAval = "AE"
                End Select
              End If

              Select Case DataRows.Try(row, "Fk_Avaliacao", 0)
                Case 1 : notAval = "P"
                Case 2 : notAval = "NP"
                Case 3 : notAval = "A"
                Case 4 : notAval = "NA"
                Case 5 : notAval = "AE"
              End Select

            Next
          End If

          If Not nSujeitoAval = "" Then
            valNota = "--"
          End If

          ' For discipline 11 the CIF cell repeats the grade cell.
          If dr2.PK_Disciplina = 11 Then
            valCF = valNota
          End If

          rData.Add(If(numFA = 0, "--", numFA))
          rData.Add(If(numFAD = 0, "--", numFAD))
          rData.Add(valNota)
          rData.Add(If(valCF = "0", "--", valCF))
          rData.Add(notAval)
        Next

        ' A missing situation date falls back to 1 January 1900, which is earlier than any real
        ' cutoff.
        Dim dataSit As Date = DataRows.Try(Of Date)(dr, "DataSituacao", New Date(1900, 1, 1))
        Dim situacaoMat As String = ""
        Dim idSituacao As Integer = .Item("IDSituacao")
        ' Other situations are shown as the situation abbreviation followed by its date, taken
        ' from hashSituacao.
        If Not idSituacao.IsIn(1, 8) Then 'Matriculado/CondicionalEst
          situacaoMat = String.Concat(hashSituacao(idSituacao).Abreviatura, " - ", CStr(dataSit))
        End If

        ' When the school configuration enables VerificaRF, a code 4 student younger than 18 on
        ' the situation date is shown as "RF - dd/mm/yyyy".
        If configEscola.VerificaRF And idSituacao = 4 Then 'EF
          Dim idade = New GLOBAL_.UtilService().CalculaIdade(aluno.Nascimento, dataSit)
          If idade < 18 Then situacaoMat = "RF - " & dataSit.To_ddmmyyyy_ZeroPadded
        End If

        ' A code 11 situation dated before dataTermo drops the student from the sheet entirely,
        ' because no row is added.
        If idSituacao = 11 AndAlso DataRows.Try(Of Date)(dr, "DataSituacao", New Date(1900, 1, 1)) < dataTermo.Date Then
          'NÃO MOSTRAR OS ALUNOS FALECIDOS NOVAMENTE. PASSARAM A ALUNOS DE OUTRA SITUAÇÃO
          Continue For
        End If

        'caso  a data seja maior que a data termo ou data de emissão da pauta não mostra acção acessória
        If IsDate(dataSit) Then
          ' Code 4 text is cleared only in periods 1 and 2 when its date is after
          ' maxDataSituacaoEF. Any other situation dated after dataTermo is cleared in every
          ' period.
          If idSituacao = 4 Then
            'caso EF adicional entre o ínicio e o maxDataSituacaoEF
            If periodo.IsIn(1, 2) AndAlso maxDataSituacaoEF < dataSit Then
              situacaoMat = ""
            End If
          Else
            If dataTermo < dataSit Then
              situacaoMat = ""
            End If
          End If
        End If

        'Se a matrícula estiver com situação de EF adicional/Rematrícula não deve mostrar as menções
        If Not {4, 3, 2, 7}.Contains(idSituacao) Then
          ' The mention comes from the enrolment's overall evaluation found through pkAvaliacao.
          ' comAverb shows it whenever one exists, and the other two flags show it only when its
          ' key falls outside {1, 3} or {2, 4, 5}.
          Dim pkAvalMat As AvaliacaoMatricula = lAvalMat.Find(Function(x) x.Pk_AvaliacaoMatricula = pkAvaliacao)

          If comAverb AndAlso Not pkAvalMat Is Nothing Then
            situacaoMat = pkAvalMat.Avaliacao
          End If

          If semAverbPositivos AndAlso Not pkAvalMat Is Nothing AndAlso Not {1, 3}.Contains(pkAvalMat.Pk_AvaliacaoMatricula) Then
            situacaoMat = pkAvalMat.Avaliacao
          End If

          If semAverNegativos AndAlso Not pkAvalMat Is Nothing AndAlso Not {2, 4, 5}.Contains(pkAvalMat.Pk_AvaliacaoMatricula) Then
            situacaoMat = pkAvalMat.Avaliacao
          End If
        End If

        ' A "not subject to evaluation" reason takes precedence over any situation or mention
        ' text.
        If Not nSujeitoAval = "" Then
          situacaoMat = nSujeitoAval
        End If

        rData.Add(situacaoMat)
        rData.Add(aluno.NumeroProcesso.ToString())
        ' Left empty here because the legends are complete only after every student has been
        ' processed.
        rData.Add("")
        rData.Add("")

        If eTecnologico Then
          rData.Add(PAT.ToString)
        End If

        result.Rows.Add(rData.ToArray())
      End With

    Next

    ' After the loop the full legends are known, so they are written into every row. AcceptChanges
    ' keeps the rows unmodified for the caller.
    result.AcceptChanges()

    For Each dr As DataRow In result.Rows
      dr("Alineas") = Str_alineas
      dr("LegendaNotas") = str_notas
      dr.AcceptChanges()
    Next

    'sort
    Dim sortOpcao As String = "Nome"
    ' Rows are sorted by name when ordenarAlfa is set. Otherwise they follow the same key used for
    ' the number column: process number when ordemProcesso is set, or the class number.
    If Not ordenarAlfa Then
      sortOpcao = If(ordemProcesso, "Num_Processo", "Num_Matricula")
    End If

    DTo = GLOBAL_.UtilService.SortDT(Of Integer)(result, sortOpcao, True)

    Return DTo

  End Function

End Class
End Namespace
