' Assembles a 70-column table of final classifications with one row per student enrolment in a
' class, for a course that spans the three linked classes returned by ServicoTurma. Absence counts
' and module marks are fetched with raw SQL across all three classes. Three discipline lists,
' split by formation component, decide which fixed-width block each discipline fills. Each student
' row is built from per-discipline final marks, summed absences and situation codes, then the Fct,
' Pap and course-average values stored on the enrolment, and ends with a computed final situation
' text. The class list must hold at least three ids, because indexes 0 to 2 are read directly.
Option Strict On
Imports MilaLia.Core.Extensions.System
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Imports SubSonic

Namespace DAL
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' IDTurma picks the students, while the other classes of the same course only widen the
        ''' marks, absences and discipline lookups. DataFimFaltas is the upper bound for counted
        ''' absences, UsaNumeroOrdemTurma chooses the number shown in the first column, and
        ''' OrdemAlfabetica chooses the returned row order.
        ''' </summary>
        Function ImprimirMapa110(ByVal IDEscola As Integer, ByVal IDTurma As Integer, ByVal DataFimFaltas As DateTime, ByVal UsaNumeroOrdemTurma As Boolean, ByVal OrdemAlfabetica As Boolean) As DataTable
            Dim Dt_Retorno As New DataTable
            Dim DS_Padrao As New DataSet
            Dim ListaAverbamentos As New List(Of DTOGenericoPK_Valor)

            ' Values are added by position at the end, so this column order must match the order
            ' of Linha: number, name, then 16 four-value blocks, then four closing values.
            Dt_Retorno.Columns.Add("Numero", GetType(String))
            Dt_Retorno.Columns.Add("Nome", GetType(String))
            ' Each block receives, in order, the discipline sigla, its final mark, its absence
            ' count and its status flag (AP, NA, NI or a situation code). Blocks 1-7, 8-10 and
            ' 11-15 hold the three discipline groups, and block 16 holds Fct.
            For i As Integer = 1 To 16
                Dt_Retorno.Columns.Add("Disciplina" & i, GetType(String))
                Dt_Retorno.Columns.Add("CF" & i, GetType(String))
                Dt_Retorno.Columns.Add("Faltas" & i, GetType(String))
                Dt_Retorno.Columns.Add("Obs" & i, GetType(String))
            Next

            ' These four end columns receive, in order, the Pap mark, its AP/NA flag, the course
            ' average and the computed final situation text.
            Dt_Retorno.Columns.Add("PAP_CF", GetType(String))
            Dt_Retorno.Columns.Add("PAP_OBS", GetType(String))
            Dt_Retorno.Columns.Add("CFC", GetType(String))
            Dt_Retorno.Columns.Add("SitFinal", GetType(String))
            Dt_Retorno.AcceptChanges()

            ' The course's class ids, with index 0 treated as the first class; every cross-class
            ' query below uses this list.
            Dim ListaIDsTurmasTecnologica As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(IDTurma, IDEscola)
            Dim Turma1 As Integer = ListaIDsTurmasTecnologica(0)
            ' Starts with the first class only; Fk_Ano 15 adds the second class below, and any
            ' year other than 15 or 16 keeps just this one id for the per-discipline situation
            ' lookup.
            Dim ListaIDsTurmas2 As List(Of Integer) = ({Turma1}).ToList

            Dim Turma As New Turma(IDTurma)
            ' Fk_Ano 16 adds the second and third classes, so the per-subject status
            ' lookup then covers all three classes.
            If Turma.Fk_Ano = 15 OrElse Turma.Fk_Ano = 16 Then ListaIDsTurmas2.Add(ListaIDsTurmasTecnologica(1))
            If Turma.Fk_Ano = 16 Then
                ListaIDsTurmas2.Add(ListaIDsTurmasTecnologica(2))
                ' Averbamento values are needed only for year 16, where they can override the
                ' final situation; other years keep the empty list.
                ListaAverbamentos = ServicoUtil.GetListaValoresAverbamento(0)
            End If

            ' Absences are counted from this date. The 1900-01-01 default stays when the first
            ' class does not exist or its academic year has no P1 start date, leaving the lower
            ' bound open in practice.
            Dim DataInicio As New Date(1900, 1, 1)
            Dim TurmaBase As Turma = New Turma(ListaIDsTurmasTecnologica(0))
            If Not TurmaBase.IsNew Then
                Dim Ano As AnoLectivo = New AnoLectivo(AnoLectivo.Columns.Ano, TurmaBase.AnoLectivo)
                If Ano.P1DataInicioHasValue Then
                    DataInicio = Ano.P1DataInicio
                End If
            End If

            Dim ListaDisciplinasTurmas = ServicoTurma.DaListaDisciplinasTurma3Anos(ListaIDsTurmasTecnologica, True)

            ' Maps situation ids to short codes; X, NF, AM and TR are tested by value below, and
            ' any other code is shown as it stands.
            Dim SituacoesMatricula As IDictionary(Of Integer, String) = DataTables.ToDictionary(Of Integer, String)(ServicoMatricula.DaListaValoresSituacaoMatricula(2))

            ' Counts absence time entries per student and discipline over all three classes; the
            ' discipline loop reads the result back by FK_Aluno and FK_Disciplina.
            Dim SqlFrom As String = DB.Select(Matricula.Columns.Fk_Aluno, MatrizCurricular.Columns.Fk_Disciplina, "COUNT(" & TempoTipoFaltum.Columns.Pk_TempoTipoFalta & ") AS Faltas").From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).BuildSqlStatement
            ' Only absence types 1, 3 and 4 count, and only when their date falls between
            ' DataInicio and DataFimFaltas.
            SqlFrom &= "WHERE (" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " IN " & UtilService.BuildIN(ListaIDsTurmasTecnologica, "") & ") AND (" & Tables.TempoTipoFaltum & "." & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4)) AND (" & UtilService.SQLIsBetween(String.Concat(Tables.LinhaMatriculaFaltum, ".", LinhaMatriculaFaltum.Columns.DataFalta), DataInicio, DataFimFaltas) & ") "
            SqlFrom &= "GROUP BY " & Matricula.Columns.Fk_Aluno & " , " & MatrizCurricular.Columns.Fk_Disciplina & ""

            Dim DS_Faltas As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SqlFrom)

            ' Takes each student's highest mark per curricular module across the three classes.
            ' Because there is one row per student and module, the row counts taken later act as
            ' credit counts.
            Dim SqlString As String = "SELECT " & Matricula.Fk_AlunoColumn.QualifiedName & ", MAX(" & LinhaMatriculaModulo.NotaColumn.QualifiedName & ") AS Nota, " & ModuloCurricular.Pk_ModuloCurricularColumn.QualifiedName & " "
            SqlString &= "FROM " & Tables.LinhaMatriculaModulo & " INNER JOIN "
            SqlString &= "" & Tables.LinhaMatricula & " ON " & LinhaMatriculaModulo.Fk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " INNER JOIN "
            SqlString &= "" & Tables.Matricula & " ON " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & Matricula.Pk_MatriculaColumn.QualifiedName & " INNER JOIN "
            SqlString &= "" & Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
            SqlString &= "" & Tables.DistribuicaoModulo & " ON " & LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn.QualifiedName & " = " & DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " INNER JOIN "
            SqlString &= "" & Tables.ModuloCurricular & " ON " & DistribuicaoModulo.Fk_ModuloCurricularColumn.QualifiedName & " = " & ModuloCurricular.Pk_ModuloCurricularColumn.QualifiedName & " INNER JOIN "
            SqlString &= "" & Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " AND "
            SqlString &= "" & DistribuicaoModulo.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " "
            ' Only modules with a positive workload and enrolment lines in situation 1 are
            ' included, so a module without such a line adds to neither credit count.
            SqlString &= "WHERE (" & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaIDsTurmasTecnologica, "") & ") AND (" & DistribuicaoModulo.CargaHorariaColumn.QualifiedName & " > 0) AND (" & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " = 1) "
            SqlString &= "GROUP BY " & Matricula.Fk_AlunoColumn.QualifiedName & ", " & ModuloCurricular.Pk_ModuloCurricularColumn.QualifiedName & " "

            Dim DS_NotasTecnologicas As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SqlString)

            Dim ListaIdsDisciplinasTodaEscolaridade As List(Of Integer)
            Dim ListaIdsDisciplinasTrêsAnos As List(Of Integer)
            Dim ListaIdsDisciplinasDoisAnos As List(Of Integer)

            ' Disciplines of formation component 13 that have workload in any of the three classes
            ' fill the first seven blocks.
            DS_Padrao = DB.Select("DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(13) _
                .And(OfertaCurricular.Columns.Fk_Turma).In(ListaIDsTurmasTecnologica) _
                .And(OfertaCurricular.CargaHorariaColumn.QualifiedName).IsGreaterThan(0) _
                .ExecuteDataSet()
            ListaIdsDisciplinasTodaEscolaridade = DataTables.Distinct(DS_Padrao.Tables(0), "Fk_Disciplina").ToList

            ' Component 6 disciplines fill blocks 8 to 10.
            DS_Padrao = DB.Select("DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(6) _
                .And(OfertaCurricular.Columns.Fk_Turma).In(ListaIDsTurmasTecnologica) _
                .And(OfertaCurricular.CargaHorariaColumn.QualifiedName).IsGreaterThan(0) _
                .ExecuteDataSet()
            ListaIdsDisciplinasTrêsAnos = DataTables.Distinct(DS_Padrao.Tables(0), "Fk_Disciplina").ToList

            ' Component 14 disciplines fill blocks 11 to 15; discipline 323 is left out here, just
            ' as it is removed from the course list below.
            DS_Padrao = DB.Select("DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(14) _
                .And(OfertaCurricular.Columns.Fk_Turma).In(ListaIDsTurmasTecnologica) _
                .And(OfertaCurricular.CargaHorariaColumn.QualifiedName).IsGreaterThan(0) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsNotEqualTo(323).ExecuteDataSet()
            ListaIdsDisciplinasDoisAnos = DataTables.Distinct(DS_Padrao.Tables(0), "Fk_Disciplina").ToList

            ' Returns one row per student, enrolment and class number in IDTurma only, with the
            ' lowest situation id over that enrolment's lines. Rows come ordered by
            ' NumeroOrdemTurma, which stays the returned order unless OrdemAlfabetica is set.
            Dim DS_Aluno As DataSet = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy), New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy), New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", AggregateFunction.GroupBy), New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "FK_Situacao", AggregateFunction.Min)) _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma) _
                .IsEqualTo(IDTurma) _
                .And(OfertaCurricular.Columns.CargaHoraria) _
                .IsGreaterThan(0) _
                .OrderAsc(Matricula.Columns.NumeroOrdemTurma) _
                .ExecuteDataSet()

            ' Course disciplines across the three classes drive the per-student loop. Their order
            ' decides which disciplines take the capped block slots when a group has more
            ' disciplines than fit.
            Dim DisciplinasHabilitacoes As List(Of DTODisciplinasCurso) = ServicoCurso.PreencheDisciplinasCursoDisponivel(ListaIDsTurmasTecnologica(0), ListaIDsTurmasTecnologica(1), ListaIDsTurmasTecnologica(2))
            DisciplinasHabilitacoes.RemoveAll(Function(DH As DTODisciplinasCurso) DH.Fk_Disciplina = 323)

            ' Caches each discipline's sigla once; a discipline id repeated in the course list
            ' keeps the first sigla stored.
            Dim DicionarioSiglas As New Dictionary(Of Integer, String)
            For Each DisciplinaHabilitacao As DTODisciplinasCurso In DisciplinasHabilitacoes
                Dim Disc As New Disciplina(DisciplinaHabilitacao.Fk_Disciplina)
                If Not DicionarioSiglas.ContainsKey(DisciplinaHabilitacao.Fk_Disciplina) Then DicionarioSiglas.Add(DisciplinaHabilitacao.Fk_Disciplina, Disc.Sigla)
            Next

            For Each Aluno As DataRow In DS_Aluno.Tables(0).Rows
                Dim Linha As New List(Of String)
                Dim ListaObs1 As New List(Of String)
                Dim ListaObs2 As New List(Of String)
                Dim ObsPap_CF As New List(Of String)
                ' Missing values become 0 through TryGetValue, so a situation of 0 simply finds no
                ' code in SituacoesMatricula and leaves CFC at '--'.
                Dim IDMatricula As Integer = ServicoUtil.TryGetValue(Of Integer)(Aluno("PK_Matricula"), 0)
                Dim IDAluno As Integer = ServicoUtil.TryGetValue(Of Integer)(Aluno("FK_Aluno"), 0)
                Dim NumeroOrdemTurma As Integer = ServicoUtil.TryGetValue(Of Integer)(Aluno("NumeroOrdemTurma"), 0)
                Dim SituacaoMatricula As Integer = ServicoUtil.TryGetValue(Of Integer)(Aluno("FK_Situacao"), 0)

                ' DI1, DI2 and DI3 count the blocks already filled in each group and cap the
                ' groups at 7, 3 and 5 blocks.
                Dim DI1 As Integer = 0
                Dim DI2 As Integer = 0
                Dim DI3 As Integer = 0
                Dim ErroObs2 As Boolean = False
                ' Defaults shown when the enrolment has no Fct, Pap or average: '--' for marks and
                ' 'NA' for their flags.
                Dim PAP_CF As String = "--"
                Dim PAP_NF As String = "NA"
                Dim PAP_OBS As String = "--"
                Dim PAP_NH As String = "NA"
                Dim Media3 As String = "--"
                Dim CFC As String = "--"

                ' This student's final marks per discipline; an empty list later yields 'Não
                ' Concluiu' when no earlier branch decides the result.
                Dim Habilitacoes As List(Of DTODisciplinasHabilitacoes) = ServicoHabilitacao.DaListaDisciplinasHabilitacoes(IDTurma, IDAluno, IDEscola)

                ' The enrolment situation seeds CFC: X leaves it at '--', NF only sets ErroObs2,
                ' and any other code, such as AM or TR, is kept for the final decision.
                If SituacoesMatricula.ContainsKey(SituacaoMatricula) Then
                    Select Case SituacoesMatricula(SituacaoMatricula)
                        Case Is = "X"
                            Exit Select
                        Case Is = "NF"
                            ErroObs2 = True
                        Case Else
                            CFC = SituacoesMatricula(SituacaoMatricula)
                    End Select
                End If

                ' Set when any course discipline has a final mark of 9 or less, or no mark at all;
                ' this sends the final decision to the credit check.
                Dim ErroUni As Boolean = False
                For Each DisciplinaTurma As DTODisciplinasCurso In DisciplinasHabilitacoes
                    Dim SomaFaltas As Integer = 0
                    Dim Classificacao As Double = 0
                    Dim CF As String = "--"
                    Dim Faltas As String = "--"
                    Dim NF As String = "NA"
                    Dim Obs As String = ""

                    Dim DisciplinaID As Integer = DisciplinaTurma.Fk_Disciplina
                    If DicionarioSiglas.ContainsKey(DisciplinaID) Then Obs = DicionarioSiglas(DisciplinaID)

                    ' Only the first matching record's ClassificacaoFinal is used; with no match
                    ' the mark stays 0.
                    Dim Habilitacao As List(Of DTODisciplinasHabilitacoes) = (From Hab As DTODisciplinasHabilitacoes In Habilitacoes
                                                                          Where Hab.Pk_Disciplina = DisciplinaID).ToList

                    If Habilitacao IsNot Nothing AndAlso Habilitacao.Count > 0 Then
                        Classificacao = ServicoUtil.TryGetValue(Of Double)(Habilitacao(0).ClassificacaoFinal, 0)
                    End If
                    ' A mark must be above 9 to count. A mark of 14 gives CF '14' and AP, while 9
                    ' or a missing mark keeps '--' and NA and sets ErroUni.
                    If Classificacao > 9 Then
                        CF = CStr(Classificacao)
                        NF = "AP"
                    Else
                        ErroUni = True
                    End If

                    ' Without approval, the discipline's own situation across ListaIDsTurmas2
                    ' decides the flag: X keeps NA, NF becomes NI, any other code replaces it, and
                    ' an id not in the dictionary keeps NA.
                    If NF = "NA" Then
                        Dim SituacaoDisciplina As Integer = ServicoMatricula.GetSituacaoAlunoDisciplina(IDAluno, DisciplinaTurma.IDMatrizCurricular, ListaIDsTurmas2)
                        If SituacoesMatricula.ContainsKey(SituacaoDisciplina) Then
                            Select Case SituacoesMatricula(SituacaoDisciplina)
                                Case Is = "X"
                                    Exit Select
                                Case Is = "NF"
                                    NF = "NI"
                                Case Else
                                    NF = SituacoesMatricula(SituacaoDisciplina)
                            End Select
                        End If
                    End If

                    ' Sums the absence counts for this student and discipline; a total of zero is
                    ' shown as '--'.
                    Dim LinhasFaltas As DataRow() = DS_Faltas.Tables(0).Select("FK_Aluno = " & IDAluno & " AND FK_Disciplina = " & DisciplinaTurma.Fk_Disciplina & "")
                    For Each LinhaFaltas In LinhasFaltas
                        SomaFaltas += ServicoUtil.TryGetValue(Of Integer)(LinhaFaltas("Faltas"), 0)
                    Next
                    If SomaFaltas > 0 Then Faltas = CStr(SomaFaltas)

                    ' A discipline goes into every group list that holds its id, as long as that
                    ' group still has free slots; extra disciplines in a full group are not shown.
                    If ListaIdsDisciplinasTodaEscolaridade.Contains(DisciplinaTurma.Fk_Disciplina) And DI1 < 7 Then
                        ListaObs1.Add(Obs)
                        ListaObs1.Add(CF)
                        ListaObs1.Add(Faltas)
                        ListaObs1.Add(NF)
                        DI1 += 1
                    End If
                    If ListaIdsDisciplinasTrêsAnos.Contains(DisciplinaTurma.Fk_Disciplina) And DI2 < 3 Then
                        ListaObs2.Add(Obs)
                        ListaObs2.Add(CF)
                        ListaObs2.Add(Faltas)
                        ListaObs2.Add(NF)
                        DI2 += 1
                    End If
                    If ListaIdsDisciplinasDoisAnos.Contains(DisciplinaTurma.Fk_Disciplina) And DI3 < 5 Then
                        ObsPap_CF.Add(Obs)
                        ObsPap_CF.Add(CF)
                        ObsPap_CF.Add(Faltas)
                        ObsPap_CF.Add(NF)
                        DI3 += 1
                    End If
                Next

                ' Pads each group to its full width with empty blocks. When a group is already
                ' full the loop starts past its end and adds nothing; for example, DI2 = 1 adds
                ' two blocks to ListaObs2.
                For CampoEmBranco As Integer = (DI1 + 1) To 7
                    ListaObs1.Add("")
                    ListaObs1.Add("--")
                    ListaObs1.Add("--")
                    ListaObs1.Add("--")
                Next
                For CampoEmBranco As Integer = (DI2 + 1) To 3
                    ListaObs2.Add("")
                    ListaObs2.Add("--")
                    ListaObs2.Add("--")
                    ListaObs2.Add("--")
                Next
                For CampoEmBranco As Integer = (DI3 + 1) To 5
                    ObsPap_CF.Add("")
                    ObsPap_CF.Add("--")
                    ObsPap_CF.Add("--")
                    ObsPap_CF.Add("--")
                Next

                ' The enrolment's Habilitacao record supplies Fct, Pap and the course average; a
                ' missing record or a zero value keeps the defaults.
                Dim Habilitacao3Anos As New Habilitacao(Habilitacao.Columns.Fk_Matricula, IDMatricula)
                If Not Habilitacao3Anos.IsNew Then
                    If Habilitacao3Anos.FctHasValue AndAlso Habilitacao3Anos.Fct > 0 Then
                        PAP_CF = CStr(Habilitacao3Anos.Fct)
                        PAP_NF = "AP"
                    End If
                    If Habilitacao3Anos.PapHasValue AndAlso Habilitacao3Anos.Pap > 0 Then
                        PAP_OBS = CStr(Habilitacao3Anos.Pap)
                        PAP_NH = "AP"
                    End If
                    If Habilitacao3Anos.MediaCursoHasValue AndAlso Habilitacao3Anos.MediaCurso > 0 Then
                        Media3 = CStr(Habilitacao3Anos.MediaCurso)
                    End If
                End If

                ' Block 16 carries Fct: a blank sigla, the Fct mark, no absences, and its AP/NA
                ' flag.
                ObsPap_CF.Add("")
                ObsPap_CF.Add(PAP_CF)
                ObsPap_CF.Add("--")
                ObsPap_CF.Add(PAP_NF)

                ' The final situation is checked in this order. First, Fct and Pap both approved
                ' with CFC still '--' gives Concluiu when an average exists and Não Concluiu
                ' otherwise. Next come the AM and TR codes, then the credit check when ErroUni is
                ' set, then the case of no marks at all. Otherwise every discipline passed, and
                ' the student is Admitido PAP unless a Pap mark already exists.
                If PAP_NF = "AP" And PAP_NH = "AP" And CFC = "--" Then
                    If Media3 = "--" Then
                        CFC = "Não Concluiu"
                    Else
                        CFC = "Concluiu"
                    End If
                ElseIf CFC = "AM" Then
                    CFC = "Anulou Matricula"
                ElseIf CFC = "TR" Then
                    CFC = "Transferido"
                ElseIf ErroUni Then
                    ' Credits are the student's module rows, and those with a mark above 0 may
                    ' count toward the average. With 20 modules and 18 marked, 18*100/20 = 90
                    ' meets the threshold; 17 marked gives 85, which is not admitted.
                    Dim CreditosTotais As Integer = DS_NotasTecnologicas.Tables(0).Select("FK_Aluno = " & IDAluno & "").Length
                    Dim CreditosPodeIncluirNaMedia As Integer = DS_NotasTecnologicas.Tables(0).Select("FK_Aluno = " & IDAluno & " AND Nota > 0").Length
                    ' Admission labels are written only while no Pap mark exists; with a Pap mark,
                    ' CFC keeps its seeded value.
                    If CreditosTotais = 0 Then
                        If PAP_OBS = "--" Then
                            CFC = "Não Admitido PAP"
                        End If
                    ElseIf (CreditosPodeIncluirNaMedia * 100) / CreditosTotais >= 90 Then
                        If PAP_OBS = "--" Then
                            CFC = "Admitido PAP"
                        End If
                    Else
                        If PAP_OBS = "--" Then
                            CFC = "Não Admitido PAP"
                        End If
                    End If
                ElseIf Habilitacoes.Count = 0 Then
                    CFC = "Não Concluiu"
                Else
                    If PAP_OBS = "--" Then
                        CFC = "Admitido PAP"
                    End If
                End If

                ' Anything still undecided, such as a failing student who already has a Pap mark,
                ' falls back to Não Concluiu.
                If CFC = "--" Then CFC = "Não Concluiu"

                ' For year 16, an averbamento recorded on the enrolment whose id is 3 or 4
                ' replaces any of the four listed outcomes with its stored text; Anulou Matricula
                ' and Transferido are left as they are.
                If Turma.Fk_Ano = 16 Then
                    If {"Não Admitido PAP", "Admitido PAP", "Não Concluiu", "Concluiu"}.Contains(CFC) Then
                        ' GetAverbamentoMatricula yields one id, which is matched against the
                        ' values loaded for year 16; only the first match is checked.
                        Dim ListaAverbamentosRegistados = New List(Of Integer) From {ServicoMatricula.GetAverbamentoMatricula(IDMatricula)}
                        Dim RegistoAnálisado = (From Averb As DTOGenericoPK_Valor In ListaAverbamentos Where ListaAverbamentosRegistados.Contains(Averb.PK_Registo)).ToList()
                        If RegistoAnálisado IsNot Nothing AndAlso RegistoAnálisado.Count <> 0 Then
                            If {3, 4}.Contains(RegistoAnálisado(0).PK_Registo) Then
                                CFC = RegistoAnálisado(0).Valor_Registo
                            End If
                        End If
                    End If
                End If

                Dim IdentidadeAluno As New DALIDENT.IdentAluno(IDAluno)

                ' Column Numero shows either the class order number or the student's process
                ' number, depending on UsaNumeroOrdemTurma.
                Linha.Add(CStr(IIf(UsaNumeroOrdemTurma, NumeroOrdemTurma, IdentidadeAluno.NumeroProcesso)))
                Linha.Add(IdentidadeAluno.Nome)
                ' Group lists are appended in block order, 28 values, then 12, then 24 including
                ' Fct. Together with the two values before and the four after, this gives the
                ' table's 70 columns.
                Linha.AddRange(ListaObs1)
                Linha.AddRange(ListaObs2)
                Linha.AddRange(ObsPap_CF)

                ' These four fill the last columns by position, so the Pap mark lands in PAP_CF,
                ' its flag in PAP_OBS, the average in CFC and the final situation in SitFinal.
                Linha.Add(PAP_OBS)
                Linha.Add(PAP_NH)
                Linha.Add(Media3)
                Linha.Add(CFC)

                Dt_Retorno.Rows.Add(Linha.ToArray)
            Next
            Dt_Retorno.AcceptChanges()

            ' Alphabetical output is sorted on the Nome column; otherwise rows keep the
            ' NumeroOrdemTurma order of the student query.
            If OrdemAlfabetica Then
                Return Dt_Retorno.Sort("Nome").ToTable
            Else
                Return Dt_Retorno
            End If

        End Function

    End Class
End Namespace
