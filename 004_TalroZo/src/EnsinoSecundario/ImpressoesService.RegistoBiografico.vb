' Builds the DataTables behind printed secondary-school reports: a per-subject record of one
' student's years 14, 15 and 16, the list of subjects added to students of a class, two grade
' tables for the equivalence map, and a pauta overload that resolves period dates and forwards.
' DaRegistoBiograficoAluno first gathers the student's subjects and the classes they were enrolled
' in, packing each class into a '#'-joined string. It then walks every subject against every
' class, reading grades through DaFaltasENotasAluno, and appends one row per subject to the
' caller's table. ImprimirMapa001Complemento shares ImprimirMapa001's blank-grade handling and
' adds a component letter from DaComponenteDisciplina.
#Region "Imports"

Imports InovarDal
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.Impressao
Imports MilaLia.Core

#End Region

Namespace EnsinoSecundario
    Partial Public Class ImpressoesService

#Region "Registo Biográfico"

#Region "Publicos"

        ''' <summary>
        ''' Fills the caller's dt rather than building a new table, and returns that same instance.
        ''' dt must already have columns PrimeiroPeriodo1..7, SegundoPeriodo1..7 and
        ''' TerceiroPeriodo1..7, because every added row is read back through those names.
        ''' </summary>
        Public Function DaRegistoBiograficoAluno(dt As DataTable, pkAluno As Integer) As DataTable

            ' The raw SQL in the two queries below hardcodes the same year ids 14, 15 and 16, so
            ' changing this list alone does not change which subjects are found.
            Dim levevesEnsinoSecundario As List(Of Integer) = {14, 15, 16}.ToList
            Dim matriculasService As New EnsinoBasico.MatriculasNovoLayoutService
            Dim utilService As New UtilService
            Dim hAnosTurmas As New Dictionary(Of Integer, String)

            ' Subjects come from the curriculum matrix of every class the student was enrolled in
            ' during those years. Enrolment lines with situation 5 are excluded, and the rows are
            ' ordered by the matrix order.
            Dim disciplinasMatriculas As DataTable = Nothing
            ' Lista das Disciplinas do Aluno
            disciplinasMatriculas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                      DB.Select(
                          "DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                          Disciplina.Columns.NomeExtenso & " NomeExtenso", OfertaCurricular.Columns.Pk_OfertaCurricular, Matricula.Columns.Pk_Matricula, MatrizCurricular.Columns.Ordem, Turma.Columns.Fk_Ano & " Fk_Ano", Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.Fk_Matricula
                      ).From(Disciplina.Schema) _
                       .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                       .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                       .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                       .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                       .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                       .BuildSqlStatement &
                       " WHERE " & Matricula.Columns.Fk_Aluno & " = @pkAluno AND " & Turma.Columns.Fk_Ano & " IN (14, 15, 16) AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 ORDER BY " & MatrizCurricular.Columns.Ordem,
                      SQL.Parameter("pkAluno", pkAluno))

            ' Appends subjects added individually to the student's curriculum. The same subject
            ' can therefore appear twice, once from each query; the dictionary below keeps a
            ' single entry per subject id.
            disciplinasMatriculas.Merge(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                      DB.Select(Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                        Disciplina.Columns.NomeExtenso & " NomeExtenso"
                    ).From(Disciplina.Schema) _
                     .InnerJoin(AdicaoCurriculoAluno.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                     .InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn) _
                         .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                     .BuildSqlStatement &
                     " WHERE " & Turma.Columns.Fk_Ano & " IN (14, 15, 16) AND " & Matricula.Fk_AlunoColumn.QualifiedName & " = @pkAluno",
                       SQL.Parameter("pkAluno", pkAluno)))

            Dim hDisciplinas = New Dictionary(Of Integer, String)

            For Each rw As DataRow In disciplinasMatriculas.Rows
                ' Indexer assignment overwrites, so a repeated Pk_Disciplina keeps one key,
                ' holding the name from its last row.
                hDisciplinas(rw.Try("Pk_Disciplina", 0)) = rw.Try("NomeExtenso")
            Next

            Dim hTurma As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)
            ' Grouping on every selected column yields one row per class enrolment, ordered by
            ' school year ascending, so hAnosTurmas fills oldest year first.
            Using _dt As DataTable =
                DB.Select(
                      New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "Pk_Turma", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Turma.DesignacaoColumn, "Designacao", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Turma.Fk_AnoColumn, "Fk_Ano", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoSujeitoAvaliacao", SubSonic.AggregateFunction.GroupBy),
                      New SubSonic.Aggregate(LinhaMatricula.Fk_MatriculaColumn, SubSonic.AggregateFunction.GroupBy)
                  ).From(Turma.Schema) _
                  .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                  .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                  .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                  .And(Turma.Columns.Fk_Ano).In(levevesEnsinoSecundario) _
                  .OrderAsc({Turma.Columns.AnoLectivo}) _
                  .ExecuteDataSet.Tables(0)
                hTurma = utilService.DaListaNomeAnoEscolar(_dt.Distinct(Of Integer)("Fk_Ano"))

                For Each rw As DataRow In _dt.Rows
                    Dim anoLectivo As String = CStr(rw("AnoLectivo")) & "/" & CStr(rw.Try("AnoLectivo", 0) + 1)
                    Dim designacao As String = CStr(rw("Designacao"))
                    Dim nomeAnoEscolar = hTurma.Item(CInt(rw("Fk_Ano"))).NomeAbreviadoParaTurma
                    Dim PkMatricula As Integer = CInt(rw("Pk_Matricula"))
                    ' A missing class number is printed as "0".
                    Dim Nr_aluno = utilService.TryGetValue(Of String)(rw("NumeroOrdemTurma"), "0")

                    ' Field layout after splitting on '#': 0 school-year label, 1 year name, 2
                    ' class designation, 3 student number, 4 enrolment key, 5 Boolean written as
                    ' "True" or "False", 6 year id. The key is Pk_Turma, so two enrolments in the
                    ' same class leave only the last one.
                    hAnosTurmas(rw.Try("Pk_Turma", 0)) = anoLectivo & "#" & nomeAnoEscolar & "#" & designacao & "#" & Nr_aluno & "#" & PkMatricula & "#" & utilService.TryGetValue(Of Boolean)(rw("NaoSujeitoAvaliacao"), False) & "#" & rw.Try("Fk_Ano", 0)
                Next
            End Using

            ' Each subject yields one row whose first cell is its name. The cells that follow are
            ' repeated per class in hAnosTurmas order, so a given column position means the same
            ' class for every subject of this student.
            For Each kvp In hDisciplinas.Keys
                Dim detalheDisciplinas = New List(Of String)
                detalheDisciplinas.Add(hDisciplinas(kvp))
                Dim controlo = 0
                For Each k In hAnosTurmas.Keys
                    Dim obj() = Split(hAnosTurmas(k), "#")
                    ' Index 4 holds the enrolment key, which is passed as the first argument of
                    ' DaFaltasENotasAluno.
                    Dim AnoTurma = utilService.TryGetValue(Of Integer)(obj(4), 0)
                    Dim naoSujeito = utilService.TryGetValue(Of Boolean)(obj(5), False)
                    controlo += 1
                    ' These four cells identify the class: school-year label, year name,
                    ' designation and student number, each falling back to "--".
                    detalheDisciplinas.Add(utilService.TryGetValue(Of String)(obj(0), "--"))
                    detalheDisciplinas.Add(utilService.TryGetValue(Of String)(obj(1), "--"))
                    detalheDisciplinas.Add(utilService.TryGetValue(Of String)(obj(2), "--"))
                    detalheDisciplinas.Add(utilService.TryGetValue(Of String)(obj(3), "--"))

                    Dim CIF = "--"
                    Dim Exame1 = "--"
                    Dim Exame2 = "--"
                    Dim CFD = "--"
                    ' Ano_Letivo is the first half of the "N/N+1" label, so it equals the
                    ' enrolment's AnoLectivo value.
                    Dim Ano_Letivo = CInt(obj(0).Split("/"c)(0))
                    Dim NotaFinal = "--"
                    Dim nota1P = "--"
                    Dim nota2P = "--"
                    Dim nota3P = "--"
                    ' CIF, exam and CFD values are overwritten on every row, so the last row
                    ' returned wins. They are read before the Continue For, so they still print
                    ' for students not subject to assessment, whose period grades print as "--".
                    For Each rw As DataRow In DaFaltasENotasAluno(AnoTurma, k, kvp, Ano_Letivo).Rows

                        CFD = utilService.TryGetValue(Of String)(rw("CFD"), "--")
                        Exame2 = utilService.TryGetValue(Of String)(rw("Ex2"), "--")
                        Exame1 = utilService.TryGetValue(Of String)(rw("Ex1"), "--")
                        CIF = utilService.TryGetValue(Of String)(rw("CIF"), "--")

                        If naoSujeito = True Then
                            Continue For
                        End If

                        nota1P = utilService.TryGetValue(Of String)(rw("Notas1P"), "--")
                        nota2P = utilService.TryGetValue(Of String)(rw("Notas2P"), "--")
                        nota3P = utilService.TryGetValue(Of String)(rw("Notas3P"), "--")
                    Next
                    detalheDisciplinas.Add(nota1P)
                    detalheDisciplinas.Add(nota2P)
                    detalheDisciplinas.Add(nota3P)
                    detalheDisciplinas.Add(CIF)
                    detalheDisciplinas.Add(Exame1)
                    detalheDisciplinas.Add(Exame2)
                    detalheDisciplinas.Add(CFD)
                    detalheDisciplinas.Add(NotaFinal)
                    detalheDisciplinas.Add(AnoTurma.ToString())
                Next

                ' Each year adds 4 fields, 3 period fields and 6 closing fields, so the array
                ' length varies with the years. Rows.Add throws if it exceeds dt's column count and leaves
                ' missing trailing columns at their default.
                dt.Rows.Add(detalheDisciplinas.ToArray())

                ' Rows.Add appends at the end, so the last row is the one just built. Its 21
                ' period cells, three periods for each of seven class slots, are collected for the
                ' check below.
                Dim rwAdd = dt.Rows(dt.Rows.Count - 1)
                Dim listaA = New List(Of String)
                For j As Integer = 1 To 7
                    listaA.Add(utilService.TryGetValue(Of String)(rwAdd("PrimeiroPeriodo" & j), ""))
                    listaA.Add(utilService.TryGetValue(Of String)(rwAdd("SegundoPeriodo" & j), ""))
                    listaA.Add(utilService.TryGetValue(Of String)(rwAdd("TerceiroPeriodo" & j), ""))
                Next

                ' When every collected cell is "--", no class gave this subject any period grade
                ' and the row is dropped. Example: a subject with grades only in the second period
                ' of the first class keeps its row.
                If (listaA.Where(Function(x) x = "--").Count = listaA.Count) Then
                    dt.Rows.Remove(rwAdd)
                End If
            Next

            ' Commits the added rows so the returned table carries no pending changes.
            dt.AcceptChanges()
            Return dt

        End Function

        ''' <summary>
        ''' Collects the distinct subjects added to the curriculum of any student in class idTurma.
        ''' It returns one DTO per subject, with only the subject key and both names filled and the
        ''' other fields zeroed, empty or False.
        ''' </summary>
        Function DaListaDisciplinasEnsinoArticuladoDaTurma(idTurma As Integer) As List(Of DTODisciplinasTurmaSecundario)

            Dim alunosTurma As List(Of DTOAlunosTurma) = New TurmaService().DaListaAlunosTurma(idTurma)
            ' Distinct enrolment keys keep the IN list below free of repeats.
            Dim listaMatriculas = alunosTurma.Select(Function(x) x.FK_Matricula).Distinct

            Dim listaDisciplinas = New List(Of DTODisciplinasTurmaSecundario)

            Dim adicoes = DB.Select().From(AdicaoCurriculoAluno.Schema).Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(listaMatriculas).ExecuteAsCollection(Of AdicaoCurriculoAlunoCollection)

            For Each a In adicoes
                ' The subject is loaded for every addition, including repeats, before the
                ' duplicate check.
                Dim disc As New Disciplina(a.Fk_Disciplina)
                ' Deduplicates by subject key, so the first addition found for a subject decides
                ' its entry and list position.
                If (listaDisciplinas.Exists(Function(x) x.FK_Disciplina = disc.Pk_Disciplina)) Then Continue For
                listaDisciplinas.Add(New DTODisciplinasTurmaSecundario(a.Fk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso, disc.NomeReduzido, 0, "", 0, 0, 0, False, 0, False))
            Next

            Return listaDisciplinas

        End Function

#End Region

#End Region

#Region "Mapa 001 - Registo de Equivalência"
#Region "Públicos"
        ''' <summary>
        ''' Produces one row per entry of hab.Lista_Notas, in list order, with the subject's full
        ''' name and its four grades and final grade as text.
        ''' </summary>
        Public Function ImprimirMapa001(hab As DTOHabilitacoesSecundario) As DataTable

            ' Conteúdo
            Dim dtResultado As New DataTable
            dtResultado.Columns.Add("Disciplina", GetType(String))
            dtResultado.Columns.Add("Nota10Ano", GetType(String))
            dtResultado.Columns.Add("Nota11Ano", GetType(String))
            dtResultado.Columns.Add("Nota12Ano", GetType(String))
            dtResultado.Columns.Add("NotaExame", GetType(String))
            dtResultado.Columns.Add("NotaFinal", GetType(String))
            dtResultado.AcceptChanges()


            For Each nota As DTOHabilitacoesSecundarioNotasComCores In hab.Lista_Notas
                Dim disc As New DALENSINOBASICO.Disciplina(nota.FK_Disciplina)
                Dim n10Ano As String = nota.Nota10_Ano
                Dim n11Ano As String = nota.Nota11_Ano
                Dim n12Ano As String = nota.Nota12_Ano
                Dim nExame As String = nota.Nota_Exame
                Dim nFinal As String = nota.NotaFinal

                ' In Visual Basic, comparing Nothing to "" gives True, so null grades print as
                ' "--" too. Example: Nota10_Ano "0" prints "--", while "14" prints unchanged.
                If nota.Nota10_Ano = "" Or nota.Nota10_Ano = "0" Then
                    n10Ano = "--"
                End If
                If nota.Nota11_Ano = "" Or nota.Nota11_Ano = "0" Then
                    n11Ano = "--"
                End If
                If nota.Nota12_Ano = "" Or nota.Nota12_Ano = "0" Then
                    n12Ano = "--"
                End If
                If nota.Nota_Exame = "" Or nota.Nota_Exame = "0" Then
                    nExame = "--"
                End If
                If nota.NotaFinal = "" Or nota.NotaFinal = "0" Then
                    nFinal = "--"
                End If

                dtResultado.Rows.Add(New Object() {disc.NomeExtenso, n10Ano, n11Ano, n12Ano, nExame, nFinal})
            Next

            Return dtResultado
        End Function

        ''' <summary>
        ''' Same rows and blank-grade rule as ImprimirMapa001, with a Componente column inserted
        ''' after the subject name.
        ''' </summary>
        Public Function ImprimirMapa001Complemento(hab As DTOHabilitacoesSecundario) As DataTable

            ' Conteúdo
            Dim dtResultado As New DataTable
            dtResultado.Columns.Add("Disciplina", GetType(String))
            dtResultado.Columns.Add("Componente", GetType(String))
            dtResultado.Columns.Add("Nota10Ano", GetType(String))
            dtResultado.Columns.Add("Nota11Ano", GetType(String))
            dtResultado.Columns.Add("Nota12Ano", GetType(String))
            dtResultado.Columns.Add("NotaExame", GetType(String))
            dtResultado.Columns.Add("NotaFinal", GetType(String))
            dtResultado.AcceptChanges()


            For Each nota As DTOHabilitacoesSecundarioNotasComCores In hab.Lista_Notas
                Dim disc As New DALENSINOBASICO.Disciplina(nota.FK_Disciplina)
                Dim n10Ano As String = nota.Nota10_Ano
                Dim n11Ano As String = nota.Nota11_Ano
                Dim n12Ano As String = nota.Nota12_Ano
                Dim nExame As String = nota.Nota_Exame
                Dim nFinal As String = nota.NotaFinal

                If nota.Nota10_Ano = "" Or nota.Nota10_Ano = "0" Then
                    n10Ano = "--"
                End If
                If nota.Nota11_Ano = "" Or nota.Nota11_Ano = "0" Then
                    n11Ano = "--"
                End If
                If nota.Nota12_Ano = "" Or nota.Nota12_Ano = "0" Then
                    n12Ano = "--"
                End If
                If nota.Nota_Exame = "" Or nota.Nota_Exame = "0" Then
                    nExame = "--"
                End If
                If nota.NotaFinal = "" Or nota.NotaFinal = "0" Then
                    nFinal = "--"
                End If

                ' The component letter comes from the grade's subject type. An unmapped type
                ' leaves the cell empty.
                dtResultado.Rows.Add(New Object() {
                     disc.NomeExtenso,
                     DaComponenteDisciplina(nota.Fk_TipoDisciplina),
                     n10Ano, n11Ano, n12Ano, nExame, nFinal})
            Next

            Return dtResultado
        End Function
#End Region

        ''' <summary>
        ''' Maps subject-type ids to a one- or two-letter component code. The four id lists do not
        ''' overlap, so the order of the tests does not change the result. Example: type 4 gives
        ''' "E", type 0 gives "CC" and type 7 gives "".
        ''' </summary>
        Private Function DaComponenteDisciplina(idTipo As Integer) As String
            If idTipo.IsIn({1, 2, 8, 9, 21, 22, 29, 30}) Then
                Return "G"
            ElseIf idTipo.IsIn({3, 4, 5, 6}) Then
                Return "E"
            ElseIf idTipo.IsIn({11, 12, 13, 14, 24, 25, 26, 33, 34}) Then
                Return "T"
            ElseIf idTipo.IsIn({10, 23, 31, 32, 35}) Then
                Return "C"
            ElseIf idTipo = 0 Then
                Return "CC"
            Else
                Return ""
            End If
        End Function
#End Region

#Region "Mapa 003 - Pauta Final"
        ''' <summary>
        ''' Kept for callers that pass raw period dates. The overload it calls takes the start, end
        ''' and maximum-situation dates explicitly.
        ''' </summary>
        <Obsolete("Usar ImprimirMapa003 com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas")>
        Public Function ImprimirMapa003(pkTurma As Integer, periodo As Integer, lDisciplinas As List(Of DTODisciplinasTurma), ordemProcesso As Boolean,
                                        faltasPorPeriodo As Boolean, anoLectivo As Integer, lDatasPeriodo As List(Of DateTime),
                                        ordenarAlfa As Boolean, soMatriculados As Boolean, formatoNome As FormatoNomeAluno, trancado As Boolean) As DataTable
            ' Start, end and maximum-situation dates are resolved from the class, the period, the
            ' given dates and faltasPorPeriodo. Those last two arguments are used only here and
            ' are not forwarded.
            Dim cDatas = Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, lDatasPeriodo, faltasPorPeriodo)

            ' Forwards with a final argument of True, which this overload does not let callers
            ' choose.
            Return ImprimirMapa003(pkTurma, periodo, cDatas.DataInicio, cDatas.DataTermo, cDatas.DataMaxSituacaoEF, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, soMatriculados, formatoNome, trancado, True)
        End Function
#End Region

    End Class
End Namespace
