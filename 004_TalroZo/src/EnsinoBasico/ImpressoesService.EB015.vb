' Appends to the supplied table one row per training module (UFCD) that the student is enrolled in
' across the given school years. Each row has a block of columns for every class the student
' attended in those years. Module ids come from a joined query over modular matrix, offer, class
' and enrolment, and are resolved to their UFCD label; class data is packed into '#'-separated
' strings keyed by class id. For every module and class, absences, period grades and enrolment
' situation are fetched from the enrolment services, and unused class blocks are padded up to
' seven. Rows with no grade in any period are then dropped, and non-numeric grade codes met on the
' way are added to the caller's legend list.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions
Imports SubSonic.Extensions
Imports InovarDal.SubSonicHelper
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient
Imports MilaLia
Imports MilaLia.Core
Imports SubSonic
Imports BelmeRex.API

Namespace EnsinoBasico
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Returns the same table instance it receives, with no rows added when the VersaoProfij
        ''' check fails. legenda is filled in place with one entry per non-numeric grade met, so the
        ''' same code can appear more than once.
        ''' </summary>
        Public Function PreencheTabelasImpressaoRegistoBiografico_EB015Modulos(ByVal dt As DataTable, ByVal pkAluno As Integer, ByVal lAnos As List(Of Integer), ByRef legenda As List(Of String), ByVal acores As Boolean) As DataTable
            Dim versaoProfija As Boolean = False
            Try
                ' Constructing VersaoProfij(1) serves only as a check: any exception sets the flag
                ' to False and the method returns the table untouched.
                Dim vp = New VersaoProfij(1)
                versaoProfija = True
            Catch ex As Exception
                versaoProfija = False
            End Try

            If versaoProfija = False Then Return dt

            Dim MatriculasNovoLayoutService As New MatriculasNovoLayoutService
            Dim matriculaService As New MatriculaService
            Dim UtilService As New GLOBAL_.UtilService

            ' Keyed by Pk_Turma. Each value holds nine '#'-separated fields: school year, year
            ' name, designation, class order number, enrolment id, not-subject-to-assessment flag,
            ' Fk_Ano, situation code and situation date. A second enrolment in the same class
            ' overwrites the first.
            Dim dadosTurmas As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

            '#Region "Extrair informação das Turmas"
            'Extrair informação das Turmas
            Dim dtTurmas = SQL.Q(ConnString.SubsonicProviderHelpers.Basico,
                                 DALENSINOBASICO.DB.Select("DISTINCT " + MatrizModular.Columns.Fk_Modulo + " Pk_Disciplina",
                                           OfertaModular.Columns.Pk_OfertaModular,
                                           Matricula.Columns.Pk_Matricula,
                                           MatrizModular.Columns.Ordem,
                                           Turma.Columns.Fk_Ano + " Fk_Ano",
                                           Matricula.Columns.Fk_Aluno,
                                           LinhaMatriculaModulo.Columns.Fk_Matricula) _
                                            .From(MatrizModular.Schema) _
                                            .InnerJoin(OfertaModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn) _
                                            .InnerJoin(Turma.Pk_TurmaColumn, OfertaModular.Fk_TurmaColumn) _
                                            .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                            .InnerJoin(LinhaMatriculaModulo.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                                .BuildSqlStatement() +
                                                " WHERE " + Matricula.Columns.Fk_Aluno + " = @pkAluno AND " +
                                                Turma.Columns.Fk_Ano + " IN " + UtilService.BuildIN(lAnos, "") + " AND " + LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula + " <> 5" +
                                                " ORDER BY " + MatrizModular.Columns.Ordem,
                                  SQL.Parameter("pkAluno", pkAluno))
            '#End Region

            Dim lTurmas As List(Of Integer) = dtTurmas.Distinct("Pk_Disciplina").ToList

            ' lTurmas holds distinct module ids (aliased Pk_Disciplina), taken from enrolment
            ' lines whose situation is not 5 and ordered by Ordem. They are looked up in
            ' Cursos_Ufcd through the DALMISI provider to get each module's UFCD label.
            Dim dtCursosUfcd = DALMISI.DB.Select(Cursos_Ufcd.Columns.Pk_Curso_Ufcd, Cursos_Ufcd.Columns.Ufcd).
                From(Cursos_Ufcd.Schema).
                Where(Cursos_Ufcd.Columns.Pk_Curso_Ufcd).
                [In](lTurmas).
                ExecuteDataSet().Tables(0)
            Dim dadosUfcd As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
            For Each drCursoUfcd As DataRow In dtCursosUfcd.Rows
                ' Maps module id to its UFCD text; a module without a Cursos_Ufcd row gets no
                ' entry and therefore no printed row.
                dadosUfcd(drCursoUfcd.Try(Cursos_Ufcd.Columns.Pk_Curso_Ufcd, 0)) = drCursoUfcd.Try(Cursos_Ufcd.Columns.Ufcd)
            Next

            ' Every selected column is grouped, so the query yields one row per distinct class and
            ' enrolment of the student in the requested years, ordered by school year. Unlike the
            ' module query, it does not exclude enrolment line situation 5.
            Using dtListaTurmas As DataTable = DALENSINOBASICO.DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "Pk_Turma", AggregateFunction.GroupBy),
                                                         New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy),
                                                         New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                                                         New Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", AggregateFunction.GroupBy),
                                                              New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", AggregateFunction.GroupBy),
                                                              New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoDaMatricula", AggregateFunction.GroupBy),
                                                              New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacaoDaMatricula", AggregateFunction.GroupBy),
                                                              New Aggregate(Turma.Fk_AnoColumn, "Fk_Ano", AggregateFunction.GroupBy),
                                                              New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoSujeitoAvaliacao", AggregateFunction.GroupBy),
                                                              New Aggregate(LinhaMatriculaModulo.Fk_MatriculaColumn, AggregateFunction.GroupBy)) _
                                                        .From(Turma.Schema) _
                                                        .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                                        .InnerJoin(LinhaMatriculaModulo.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                                        .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                                                        And(Turma.Columns.Fk_Ano).In(lAnos).
                                                        OrderAsc({Turma.Columns.AnoLectivo}).
                                                        ExecuteDataSet().Tables(0)
                ' Year names are fetched once for all distinct Fk_Ano values, so the loop only
                ' looks them up by id.
                Dim dadosAnosEscolares As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = UtilService.DaListaNomeAnoEscolar(dtListaTurmas.Distinct("Fk_Ano"))
                For Each drTurma As DataRow In dtListaTurmas.Rows
                    ' + binds tighter than &, so the second year is computed before concatenation:
                    ' AnoLectivo 2019 gives "2019/2020".
                    Dim anoLectivo As String = drTurma("AnoLectivo") & "/" & drTurma.Try("AnoLectivo", 0) + 1
                    Dim cursoNumeros As String = drTurma("Designacao")
                    Dim ano As String = dadosAnosEscolares(CInt(drTurma("Fk_Ano"))).NomeAbreviadoParaTurma
                    Dim pkMatricula As Integer = drTurma("Pk_Matricula")
                    Dim numeroOrdemTurma As String = drTurma.Try(Of String)("NumeroOrdemTurma", "0")
                    ' Missing values fall back to defaults so the later Split calls find the
                    ' fields they index: order number "0", flag False, situation 1, and date
                    ' 01/01/1900 in zero-padded dd/mm/yyyy form.
                    dadosTurmas(drTurma.Try("Pk_Turma", 0)) = anoLectivo & "#" & ano & "#" & cursoNumeros & "#" & numeroOrdemTurma & "#" & pkMatricula & "#" & UtilService.TryGetValue(Of Boolean)(drTurma("NaoSujeitoAvaliacao"), False) & "#" & drTurma.Try("Fk_Ano", 0) &
                        "#" & UtilService.TryGetValue(Of Integer)(drTurma("Fk_SituacaoDaMatricula"), 1) & "#" & drTurma.Try(Of String)("DataSituacaoDaMatricula", New Date(1900, 1, 1).To_ddmmyyyy_ZeroPadded())

                Next
            End Using

            ' Field 7 of each class string is the situation code. HashSituacao is called once with
            ' all codes so the per-class loop can read abbreviations from dicSituacao.
            Dim dicSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = HashSituacao(dadosTurmas.Values.Select(Function(x) CInt(Split(x, "#")(7))).ToList)

            '#Region "Ciclo por UFCD e Turma"
            For Each k As Integer In dadosUfcd.Keys

                ' One row per module: column 0 is the UFCD label, followed by one 13-column block
                ' per class.
                Dim linha As New List(Of String)
                Dim iContaDisciplinas As Integer
                linha.Add(dadosUfcd(k))
                iContaDisciplinas = 0

                '#Region "Preencher Colunas da Turma"
                For Each kvp As KeyValuePair(Of Integer, String) In dadosTurmas
                    '#Region "Vars Turma"

                    Dim anoLectivo As String = Split(kvp.Value, "#")(0)
                    Dim ano As String = Split(kvp.Value, "#")(1)
                    Dim cursoNumeros As String = Split(kvp.Value, "#")(2)
                    Dim numeroOrdemTurma As String = Split(kvp.Value, "#")(3)
                    Dim pkMatriculaTurma As Integer = Split(kvp.Value, "#")(4)
                    ' Field 5 was written from a Boolean, so converting its text back restores the
                    ' flag.
                    Dim NaoSujeito As Boolean = Split(kvp.Value, "#")(5)
                    ' Counts class blocks written, which decides how many padding blocks are added
                    ' below.
                    iContaDisciplinas += 1
                    linha.Add(anoLectivo)
                    linha.Add(ano)
                    linha.Add(cursoNumeros)
                    linha.Add(numeroOrdemTurma)
                    ' MediaFinal is not computed here and is always written as "--".
                    Dim MediaFinal = "--"
                    Dim NotaFinal = "--"
                    Dim FaltasInjustificadas As Integer = 0
                    Dim FaltasTotal As Integer = 0
                    ' School year start is taken from field 0, e.g. "2019/2020" gives 2019, and
                    ' passed to the grades query.
                    Dim anoDaTurma As Integer = Split(kvp.Value, "#")(0).Split("/"c)(0)
                    Dim nota1P As String = "--"
                    Dim nota2P As String = "--"
                    Dim nota3P As String = "--"
                    '#End Region

                    '#Region "Preencher Notas"

                    For Each drNota As DataRow In MatriculasNovoLayoutService.DaFaltasENotasAlunoEB015eEB012ModulosPrfij(pkMatriculaTurma, kvp.Key, k, anoDaTurma).Rows
                        ' If the query returns several rows, values read from later rows overwrite
                        ' those from earlier ones, since the variables are not reset per row.
                        FaltasInjustificadas = CInt(drNota("FI"))
                        FaltasTotal = CInt(drNota("FT"))

                        ' Enrolments flagged as not subject to assessment keep all grades as "--"
                        ' and report only absences.
                        If NaoSujeito Then
                            '   Pode não haver notas
                        Else

                            '#Region "Preencher Notas"

                            Dim lPeriodosTurma As List(Of Integer) = matriculaService.Get_PeriodosQueDataMatriculaAbrange(pkMatriculaTurma)

                            ' A period's grade is read only if the enrolment's dates cover that
                            ' period; otherwise it stays "--".
                            If lPeriodosTurma.Contains(1) Then
                                nota1P = drNota("Notas1P")

                                ' Non-numeric grades other than "--" are codes, so each is
                                ' explained in the legend as code » description.
                                If Not IsNumeric(nota1P) AndAlso nota1P <> "--" Then
                                    legenda.Add(nota1P & " » " & drNota.Try(Of String)("Descricao1P", ""))
                                End If
                            End If
                            If lPeriodosTurma.Contains(2) Then
                                nota2P = drNota("Notas2P")

                                If Not IsNumeric(nota2P) AndAlso nota2P <> "--" Then
                                    legenda.Add(nota2P & " » " & drNota.Try(Of String)("Descricao2P", ""))
                                End If
                            End If
                            If lPeriodosTurma.Contains(3) Then
                                nota3P = drNota("Notas3P")

                                If Not IsNumeric(nota3P) AndAlso nota3P <> "--" Then
                                    legenda.Add(nota3P & " » " & drNota.Try(Of String)("Descricao3P", ""))
                                End If
                            End If

                            ' NotaFinal takes the earliest period with a grade, not the latest:
                            ' with 1P "--", 2P "12" and 3P "14" it becomes "12".
                            If nota1P <> "--" Then
                                NotaFinal = nota1P
                            ElseIf nota2P <> "--" Then
                                NotaFinal = nota2P
                            ElseIf nota3P <> "--" Then
                                NotaFinal = nota3P
                            End If

                            '#End Region
                        End If

                        '#End Region
                    Next

                    ' These seven cells, then situation and enrolment id, follow the four identity
                    ' cells; their order must match the table layout: three period grades,
                    ' average, final grade, total absences, unjustified absences.
                    linha.Add(nota1P)
                    linha.Add(nota2P)
                    linha.Add(nota3P)
                    linha.Add(MediaFinal)
                    linha.Add(NotaFinal)
                    ' Zero absences print as "--" rather than "0".
                    linha.Add(If(FaltasTotal = 0, "--", CStr(FaltasTotal)))
                    linha.Add(If(FaltasInjustificadas = 0, "--", CStr(FaltasInjustificadas)))

                    '   Situação Matrícula
                    Dim codSituacao As Integer = Split(kvp.Value, "#")(7)
                    Dim situacaoSave() = {2, 3, 4} '#Anulado, Desistente, Rejeitado
                    Dim situacao As String = "--"
                    ' For the three codes in situacaoSave the cell shows the situation
                    ' abbreviation followed by the date from field 8 in parentheses. Any other
                    ' code uses the mention returned for this enrolment and class.
                    If situacaoSave.Contains(codSituacao) Then
                        situacao = dicSituacao(codSituacao).Abreviatura & " (" & Split(kvp.Value, "#")(8) & ")"
                    Else
                        situacao = MatriculasNovoLayoutService.ListarMencaoByIdMatricula(pkMatriculaTurma, kvp.Key)
                    End If
                    ' An empty mention is printed as "--".
                    If situacao = "" Then situacao = "--"

                    linha.Add(situacao)
                    '   Pk_Matricula da Turma
                    linha.Add(CStr(pkMatriculaTurma))
                Next
                ' With 3 classes iContaDisciplinas is 3, so padding runs for blocks 4 to 7, giving
                ' seven blocks in total. With seven or more classes no padding is added.
                Dim iContaDisciplinasCurso As Integer = iContaDisciplinas + 1
                '#End Region

                '#Region "Limpar as Colunas das Turmas por usar(máx. 7 turmas)"

                '#Region "Preencher Colunas por Usar"
                For indiceTurmaNulos As Integer = iContaDisciplinasCurso To 7
                    '#Region "3 Períodos: Notas + Média Final"

                    For indicePeriodo As Integer = 1 To 9
                        ' Nine "--" cells fill the four class-identity columns and five grade
                        ' columns of an unused block.
                        linha.Add("--")
                    Next

                    '#End Region

                    linha.Add("--")
                    ' Then come total absences, unjustified absences and situation, plus "0" in
                    ' the enrolment id column, so each padding block is 13 cells like a real one.
                    linha.Add("--")
                    linha.Add("--")
                    linha.Add("0")
                Next
                '#End Region

                dt.Rows.Add(linha.ToArray)
                ' The row just added is fetched back so its period columns can be read by name.
                Dim dr As DataRow = dt.Rows(dt.Rows.Count - 1)
                '#End Region

                'Retira linhas que não têm notas de nenhum periodo
                Dim lPeriodos = New List(Of String)
                ' Reads the three period-grade columns of each of the seven class blocks by name,
                ' 21 values in total.
                For iPeriodo = 1 To 7
                    lPeriodos.Add(dr.Try("PrimeiroPeriodo" & iPeriodo))
                    lPeriodos.Add(dr.Try("SegundoPeriodo" & iPeriodo))
                    lPeriodos.Add(dr.Try("TerceiroPeriodo" & iPeriodo))
                Next

                ' A module row where every period grade is "--" is removed. Final grade, absences
                ' and situation are not considered, so a row with only absences is also dropped.
                If lPeriodos.Where(Function(x) x = "--").Count = lPeriodos.Count Then
                    dt.Rows.Remove(dr)
                End If
            Next
            '#End Region
            dt.AcceptChanges()

            ' AcceptChanges has already marked the kept rows as unchanged before the table is
            ' returned.
            Return dt
        End Function

    End Class
End Namespace
