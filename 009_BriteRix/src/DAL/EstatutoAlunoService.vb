' Reads, saves and deletes two kinds of measures kept in separate tables, corrective measures
' ("MC") and recovery measures ("MR"), and links each one to the absence lines and lesson
' summaries it recovers. The listing methods read both tables with the same columns and reach the
' discipline through the curricular matrix. They attach each enrolment's class from TurmaService
' and produce either per-kind DTOs or combined DTOMedidasCorretivasRecuperacao items.
' SaveMedidaCorretivaRecuperacao saves the measure first to get its key, then writes the
' EstatutoAlunoSumarioRecupera links and deletes links no longer sent. Other methods sum recovered
' absences over both tables and store month locks per school and school year.
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL

''' <summary>
''' Holds no fields. Each method creates its own helper services and runs its own queries, so the
''' public methods can be called in any order and share no state between calls.
''' </summary>
Public Class EstatutoAlunoService

    ''' <summary>
    ''' Builds the combined list for a set of enrolments: first corrective measures, then recovery
    ''' measures, each block ordered by date ascending. The result keeps that two-block order and is
    ''' not sorted again, unlike the three-argument overload. Every item gets its enrolment's class
    ''' from the TurmaService dictionary, or 0 when the enrolment is not in it.
    ''' </summary>
    Public Function GetMedidasCorretivasRecuperacao(ByVal ListaPKMatriculas As List(Of Integer)) As List(Of DTOMedidasCorretivasRecuperacao)
        Dim listaDTOs As New List(Of DTOMedidasCorretivasRecuperacao)
        Dim DTemp As DataSet = New DataSet

        Dim ts As New UtilService
        Dim ServTurma As New TurmaService
        ' Fetched once before both loops, so each row needs only a dictionary lookup instead of a
        ' class query per enrolment.
        Dim DicTurma As Dictionary(Of Integer, Integer) = ServTurma.DaIDTurmaPelaMatricula(ListaPKMatriculas)

        Dim Query As SqlQuery

        Dim FaltasJustificadasRecup As Integer
        Dim FaltasInjustificadasRecup As Integer
        Dim DescricaoAvaliacao As String
        Dim dataMedida As String
        Dim NomeDisciplina As String
        Dim DescricaoModalidade As String
        Dim IDDisciplina As Integer
        Dim IDMatricula As Integer
        Dim IDTurma As Integer
        Dim IDMatrizCurricular As Integer

        ' The inner joins through MatrizCurricular to Disciplina drop any measure whose curricular
        ' matrix or discipline row is missing, so such measures never reach the list.
        Query = DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.Pk_EstatutoAlunoMedidasCorrectivas, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Data, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Modalidade, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Avaliacao, _
                         EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera, _
                         EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular, _
                         Disciplina.Columns.NomeExtenso, _
                         Disciplina.Columns.Pk_Disciplina, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula) _
        .From(EstatutoAlunoMedidasCorrectiva.Schema) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, EstatutoAlunoMedidasCorrectiva.Fk_MatrizCurricularColumn) _
        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
        .Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).In(ListaPKMatriculas)

        DTemp = Query.OrderAsc(EstatutoAlunoMedidasCorrectiva.Columns.Data).ExecuteDataSet

        ' DataRow column lookup ignores case by default, so "FK_Matricula" finds the selected
        ' Fk_Matricula column; the same holds for the other mixed-case names below.
        For Each row As DataRow In DTemp.Tables(0).Rows
            IDMatricula = ts.TryGetValue(Of Integer)(row("FK_Matricula"), 0)
            ' A null date falls back to the short-date text of 1900-01-01. That text is parsed
            ' again by CDateMinha when the DTO is built, so the DTO always receives a date string
            ' in the current culture's short pattern.
            dataMedida = ts.TryGetValue(Of String)(row("Data"), CDate("1900-01-01").ToShortDateString)
            IDMatrizCurricular = ts.TryGetValue(Of Integer)(row("FK_MatrizCurricular"), 0)
            IDDisciplina = ts.TryGetValue(Of Integer)(row("PK_Disciplina"), 0)
            NomeDisciplina = ts.TryGetValue(Of String)(row("NomeExtenso"), "")
            DescricaoModalidade = ts.TryGetValue(Of String)(row("Modalidade"), "")
            DescricaoAvaliacao = ts.TryGetValue(Of String)(row("Avaliacao"), "")
            FaltasJustificadasRecup = ts.TryGetValue(Of Integer)(row("FaltasJustificadasRecupera"), 0)
            FaltasInjustificadasRecup = ts.TryGetValue(Of Integer)(row("FaltasInjustificadasRecupera"), 0)

            ' Reset on every row so that a previous enrolment's class never carries over when the
            ' current enrolment is missing from DicTurma.
            IDTurma = 0
            If DicTurma.ContainsKey(IDMatricula) Then
                IDTurma = DicTurma(IDMatricula)
            End If

            ' True with "MC" marks the item as a corrective measure. The second loop passes False
            ' with "MR", so callers can tell which table the key belongs to before saving or
            ' deleting it.
            listaDTOs.Add(New DTOMedidasCorretivasRecuperacao(row("Pk_EstatutoAlunoMedidasCorrectivas"), IDMatricula, IDTurma, _
                                                              True, "MC", "Medida Corretiva", UtilService.CDateMinha(dataMedida).ToShortDateString, IDMatrizCurricular, IDDisciplina, NomeDisciplina, DescricaoModalidade, DescricaoAvaliacao, FaltasJustificadasRecup, FaltasInjustificadasRecup))
        Next

        ' Same projection and joins against the recovery table. Query and DTemp are reused, so the
        ' first result set must be fully consumed before this reassignment.
        Query = DB.Select(EstatutoAlunoProvasRecuperacao.Columns.Pk_EstatutoAlunoProvasRecuperacao, _
                         EstatutoAlunoProvasRecuperacao.Columns.Data, _
                         EstatutoAlunoProvasRecuperacao.Columns.Modalidade, _
                         EstatutoAlunoProvasRecuperacao.Columns.Avaliacao, _
                         EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera, _
                         EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera, _
                         EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular, _
                         Disciplina.Columns.NomeExtenso, _
                         Disciplina.Columns.Pk_Disciplina, _
                         EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula) _
      .From(EstatutoAlunoProvasRecuperacao.Schema) _
      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn) _
      .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
      .Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).In(ListaPKMatriculas)

        ' Ascending date order again, but only within this block, so recovery measures are
        ' appended after all corrective measures whatever their dates.
        DTemp = Query.OrderAsc(EstatutoAlunoProvasRecuperacao.Columns.Data).ExecuteDataSet
        For Each row As DataRow In DTemp.Tables(0).Rows
            IDMatricula = ts.TryGetValue(Of Integer)(row("FK_Matricula"), 0)
            dataMedida = ts.TryGetValue(Of String)(row("Data"), CDate("1900-01-01").ToShortDateString)
            IDMatrizCurricular = ts.TryGetValue(Of Integer)(row("FK_MatrizCurricular"), 0)
            IDDisciplina = ts.TryGetValue(Of Integer)(row("PK_Disciplina"), 0)
            NomeDisciplina = ts.TryGetValue(Of String)(row("NomeExtenso"), "")
            DescricaoModalidade = ts.TryGetValue(Of String)(row("Modalidade"), "")
            DescricaoAvaliacao = ts.TryGetValue(Of String)(row("Avaliacao"), "")
            FaltasJustificadasRecup = ts.TryGetValue(Of Integer)(row("FaltasJustificadasRecupera"), 0)
            FaltasInjustificadasRecup = ts.TryGetValue(Of Integer)(row("FaltasInjustificadasRecupera"), 0)

            IDTurma = 0
            If DicTurma.ContainsKey(IDMatricula) Then
                IDTurma = DicTurma(IDMatricula)
            End If

            ' Keys in this block come from a different table than those in the first block and may
            ' repeat numbers; only the True/False flag and "MC"/"MR" keep them apart.
            listaDTOs.Add(New DTOMedidasCorretivasRecuperacao(row("Pk_EstatutoAlunoProvasRecuperacao"), IDMatricula, IDTurma, _
                                                              False, "MR", "Medida Recuperação", UtilService.CDateMinha(dataMedida).ToShortDateString, IDMatrizCurricular, IDDisciplina, NomeDisciplina, DescricaoModalidade, DescricaoAvaliacao, FaltasJustificadasRecup, FaltasInjustificadasRecup))

        Next

        Return listaDTOs


    End Function
    ''' <summary>
    ''' Combined list for one enrolment, optionally widened to the student's three-year enrolments,
    ''' filtered by curricular matrix when IDMatriz is not 0, and then sorted with
    ''' ComparadorDTOMedidasCorretivas. The date comes from each per-kind DTO's Data_Medida and is
    ''' not reformatted here.
    ''' </summary>
    Public Function GetMedidasCorretivasRecuperacao(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer, ByVal Matriculas3Anos As Boolean) As List(Of DTOMedidasCorretivasRecuperacao)
        Dim ListaDTOs As New List(Of DTOMedidasCorretivasRecuperacao)
        ' Starts as a one-item list, so the IN clauses in the per-kind queries have a value even
        ' when the three-year lookup is not requested.
        Dim ListaMatric As List(Of Integer) = New Integer() {IDMatricula}.ToList
        If Matriculas3Anos Then
            Dim ServMatric As New MatriculaService
            ' Replaces the list instead of extending it, so IDMatricula is included only if
            ' getPKsMatricula3Anos returns it.
            ListaMatric = ServMatric.getPKsMatricula3Anos(IDMatricula)
        End If


        For Each medida As DTOEstatoAlunoMedidasCorr In DaListaEstatutoAlunoMedidasCorrectDisciplina(ListaMatric, IDMatriz)
            ListaDTOs.Add(New DTOMedidasCorretivasRecuperacao(medida.PK_EstatutoAlunoMedidasCorrectivas, _
                                                              medida.FK_Matricula, medida.FK_Turma, True, "MC", _
                                                              "Medida Corretiva", medida.Data_Medida, medida.FK_MatrizCurricular, _
                                                              medida.FK_Disciplina, medida.Nome_Disciplina, _
                                                              medida.Descricao_Modalidade, medida.Descricao_Avaliacao, _
                                                              medida.RecupFaltas_Justificadas, medida.RecupFaltas_Injust))
        Next

        For Each i As DTOEstatutoAlunoProvaRecup In DaListaEstatutoAlunoProvasRecupDisciplina(ListaMatric, IDMatriz)
            ListaDTOs.Add(New DTOMedidasCorretivasRecuperacao(i.PK_EstatutoAlunoProvaRecuperacao, _
                                                              i.FK_Matricula, i.FK_Turma, False, "MR", _
                                                              "Medida Recuperação", i.Data_Medida, i.FK_MatrizCurricular, _
                                                              i.FK_Disciplina, i.Nome_Disciplina, i.Descricao_Modalidade, _
                                                              i.Descricao_Avaliacao, i.Faltas_Justificadas, i.Faltas_Injustificadas))
        Next

        ' Sorting happens only after both kinds are merged. Without it the list would hold all
        ' corrective measures, newest first, followed by all recovery measures.
        ListaDTOs.Sort(New ComparadorDTOMedidasCorretivas)

        Return ListaDTOs
    End Function

    ''' <summary>
    ''' Per-kind list of corrective measures for several enrolments, newest first. IDMatriz 0
    ''' returns every matrix. Any other value keeps only rows whose FK_MatrizCurricular equals it,
    ''' and this filter runs in memory on the fetched DataTable rather than in the SQL.
    ''' </summary>
    Public Function DaListaEstatutoAlunoMedidasCorrectDisciplina(ByVal LpksMatric As List(Of Integer), ByVal IDMatriz As Integer) As List(Of DTOEstatoAlunoMedidasCorr)
        Dim L As New List(Of DTOEstatoAlunoMedidasCorr)
        Dim ServTurma As New TurmaService
        Dim DicTurma As Dictionary(Of Integer, Integer) = ServTurma.DaIDTurmaPelaMatricula(LpksMatric)


        Dim DTemp As DataSet

        Dim IDMatricula As Integer
        Dim IDTurma As Integer
        DTemp = DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.Pk_EstatutoAlunoMedidasCorrectivas, _
                          EstatutoAlunoMedidasCorrectiva.Columns.Data, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Modalidade, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Avaliacao, _
                         EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera, _
                         EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular, _
                         Disciplina.Columns.NomeExtenso, _
                         Disciplina.Columns.Pk_Disciplina, _
                         EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula) _
        .From(EstatutoAlunoMedidasCorrectiva.Schema) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, EstatutoAlunoMedidasCorrectiva.Fk_MatrizCurricularColumn) _
        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
        .Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).In(LpksMatric) _
        .OrderDesc(EstatutoAlunoMedidasCorrectiva.Columns.Data) _
        .ExecuteDataSet

        ' Example: with rows for matrices 12 and 57 and IDMatriz = 57, the Select in the Else
        ' branch keeps only the rows for 57; with IDMatriz = 0 both are kept. Both branches build
        ' identical DTOs.
        If IDMatriz = 0 Then
            For Each row As DataRow In DTemp.Tables(0).Rows
                IDTurma = 0
                ' Apart from the enrolment, row values go straight from the DataRow to the
                ' constructor, so a null column reaches the DTO as DBNull.Value.
                IDMatricula = row.Try("FK_Matricula", 0)
                If DicTurma.ContainsKey(IDMatricula) Then
                    IDTurma = DicTurma(IDMatricula)
                End If

                L.Add(New DTOEstatoAlunoMedidasCorr(row("Pk_EstatutoAlunoMedidasCorrectivas"), _
                                                    IDMatricula, IDTurma, row("Data"), _
                                                    row("FK_MatrizCurricular"), row("PK_Disciplina"), _
                                                    row("NomeExtenso"), row("Modalidade"), row("Avaliacao"), _
                                                    row("FaltasJustificadasRecupera"), row("FaltasInJustificadasRecupera")))
            Next
        Else
            ' The filter text is built from an Integer, so it is always a numeric equality test on
            ' the FK_MatrizCurricular column of the fetched table.
            For Each row As DataRow In DTemp.Tables(0).Select("FK_MatrizCurricular = " & IDMatriz & "")
                IDTurma = 0
                IDMatricula = row.Try("FK_Matricula", 0)
                If DicTurma.ContainsKey(IDMatricula) Then
                    IDTurma = DicTurma(IDMatricula)
                End If

                L.Add(New DTOEstatoAlunoMedidasCorr(row("Pk_EstatutoAlunoMedidasCorrectivas"), _
                                                    IDMatricula, IDTurma, row("Data"), _
                                                    row("FK_MatrizCurricular"), row("PK_Disciplina"), _
                                                    row("NomeExtenso"), row("Modalidade"), row("Avaliacao"), _
                                                    row("FaltasJustificadasRecupera"), row("FaltasInJustificadasRecupera")))
            Next
        End If


        Return L
    End Function
    ''' <summary>
    ''' Saves each DTO on its own. Items with FK_MatrizCurricular 0 are skipped by the private save,
    ''' and the returned keys are discarded, so callers that need new keys must reload the list.
    ''' </summary>
    Public Sub GravaEstatutoAlunoMedidasCorrectivas(ByVal Lista As List(Of DTOEstatoAlunoMedidasCorr), ByVal UtilizadorLOG As String)
        For Each dto As DTOEstatoAlunoMedidasCorr In Lista
            SaveEstatutoAlunoMedidasCorretivas(dto, UtilizadorLOG)
        Next
    End Sub
    ''' <summary>
    ''' Returns 0 without touching the database when the DTO has no curricular matrix. Otherwise it
    ''' builds the record from the DTO key, fills it, saves it with UtilizadorLOG and reads the key
    ''' back after Save. SaveMedidaCorretivaRecuperacao depends on that key to learn the key of a
    ''' newly inserted measure.
    ''' </summary>
    Private Function SaveEstatutoAlunoMedidasCorretivas(ByVal r As DTOEstatoAlunoMedidasCorr, ByVal UtilizadorLOG As String) As Integer
        If r.FK_MatrizCurricular = 0 Then Return 0
        Dim M As New EstatutoAlunoMedidasCorrectiva(r.PK_EstatutoAlunoMedidasCorrectivas)
        M.Fk_Matricula = r.FK_Matricula
        M.Fk_MatrizCurricular = r.FK_MatrizCurricular
        ' Data_Medida is held as a string in the DTO, so CDateMinha parses it back to a date
        ' before it is stored.
        M.Data = UtilService.CDateMinha(r.Data_Medida)
        M.Modalidade = r.Descricao_Modalidade
        M.Avaliacao = r.Descricao_Avaliacao
        M.FaltasJustificadasRecupera = r.RecupFaltas_Justificadas
        M.FaltasInJustificadasRecupera = r.RecupFaltas_Injust
        M.Save(UtilizadorLOG)
        Return M.Pk_EstatutoAlunoMedidasCorrectivas
    End Function
    ''' <summary>
    ''' Deletes only the measure row, by key. Its link rows in EstatutoAlunoSumarioRecupera are
    ''' removed separately by DeleteMedidaCorretivaRecuperacao.
    ''' </summary>
    Public Sub ApagaEstatutoAlunoMedidasCorrectivas(ByVal IDEstatutoMedida As Integer)
        ActiveRecord(Of EstatutoAlunoMedidasCorrectiva).Delete(IDEstatutoMedida)
    End Sub

    ''' <summary>
    ''' Mirror of DaListaEstatutoAlunoMedidasCorrectDisciplina for the recovery table. It uses the
    ''' same columns and joins, returns newest first, applies the same in-memory matrix filter when
    ''' IDMatriz is not 0, and sets class 0 for enrolments TurmaService does not map.
    ''' </summary>
    Public Function DaListaEstatutoAlunoProvasRecupDisciplina(ByVal LpksMatric As List(Of Integer), ByVal IDMatriz As Integer) As List(Of DTOEstatutoAlunoProvaRecup)
        Dim L As New List(Of DTOEstatutoAlunoProvaRecup)
        Dim ServTurma As New TurmaService
        Dim DicTurma As Dictionary(Of Integer, Integer) = ServTurma.DaIDTurmaPelaMatricula(LpksMatric)


        Dim DTemp As DataSet

        Dim IDMatricula As Integer
        Dim IDTurma As Integer
        DTemp = DB.Select(EstatutoAlunoProvasRecuperacao.Columns.Pk_EstatutoAlunoProvasRecuperacao, _
                         EstatutoAlunoProvasRecuperacao.Columns.Data, _
                         EstatutoAlunoProvasRecuperacao.Columns.Modalidade, _
                         EstatutoAlunoProvasRecuperacao.Columns.Avaliacao, _
                         EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera, _
                         EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera, _
                         EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular, _
                         Disciplina.Columns.NomeExtenso, _
                         Disciplina.Columns.Pk_Disciplina, _
                         EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula) _
         .From(EstatutoAlunoProvasRecuperacao.Schema) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn) _
         .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
         .Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).In(LpksMatric) _
         .OrderDesc(EstatutoAlunoProvasRecuperacao.Columns.Data) _
         .ExecuteDataSet


        If IDMatriz = 0 Then
            For Each row As DataRow In DTemp.Tables(0).Rows
                IDTurma = 0
                IDMatricula = row.Try("FK_Matricula", 0)
                If DicTurma.ContainsKey(IDMatricula) Then
                    IDTurma = DicTurma(IDMatricula)
                End If

                L.Add(New DTOEstatutoAlunoProvaRecup(row("Pk_EstatutoAlunoProvasRecuperacao"), IDMatricula, _
                                                     IDTurma, row("Data"), row("FK_MatrizCurricular"), _
                                                     row("PK_Disciplina"), row("NomeExtenso"), _
                                                     row("Modalidade"), row("Avaliacao"), _
                                                     row("FaltasJustificadasRecupera"), row("FaltasInJustificadasRecupera")))
            Next
        Else
            For Each row As DataRow In DTemp.Tables(0).Select("FK_MatrizCurricular = " & IDMatriz & "")
                IDTurma = 0
                IDMatricula = row.Try("FK_Matricula", 0)
                If DicTurma.ContainsKey(IDMatricula) Then
                    IDTurma = DicTurma(IDMatricula)
                End If

                L.Add(New DTOEstatutoAlunoProvaRecup(row("Pk_EstatutoAlunoProvasRecuperacao"), IDMatricula, _
                                                     IDTurma, row("Data"), row("FK_MatrizCurricular"), _
                                                     row("PK_Disciplina"), row("NomeExtenso"), _
                                                     row("Modalidade"), row("Avaliacao"), _
                                                     row("FaltasJustificadasRecupera"), row("FaltasInJustificadasRecupera")))
            Next
        End If

        Return L
    End Function
    ''' <summary>
    ''' Same contract as GravaEstatutoAlunoMedidasCorrectivas, for recovery measures: items without
    ''' a curricular matrix are skipped and new keys are not returned.
    ''' </summary>
    Public Sub GravaEstatutoAlunoProvasRecuperacao(ByVal Lista As List(Of DTOEstatutoAlunoProvaRecup), ByVal UtilizadorLOG As String)
        For Each dto As DTOEstatutoAlunoProvaRecup In Lista
            SaveEstatutoAlunosProvasRecuperacao(dto, UtilizadorLOG)
        Next
    End Sub
    ''' <summary>
    ''' Returns 0 without saving when no curricular matrix is set. Otherwise it saves the recovery
    ''' row built from the DTO key and returns the key read after Save.
    ''' </summary>
    Private Function SaveEstatutoAlunosProvasRecuperacao(ByVal r As DTOEstatutoAlunoProvaRecup, ByVal UtilizadorLOG As String) As Integer

        If r.FK_MatrizCurricular = 0 Then Return 0
        Dim P As New EstatutoAlunoProvasRecuperacao(r.PK_EstatutoAlunoProvaRecuperacao)
        P.Fk_Matricula = r.FK_Matricula
        P.Fk_MatrizCurricular = r.FK_MatrizCurricular
        P.Data = UtilService.CDateMinha(r.Data_Medida)
        P.Modalidade = r.Descricao_Modalidade
        P.Avaliacao = r.Descricao_Avaliacao
        ' The DTO's Faltas_Justificadas and Faltas_Injustificadas feed the justified and
        ' unjustified recovered columns. SaveMedidaCorretivaRecuperacao fills them in that order
        ' with LinhasJ and LinhasI.
        P.FaltasJustificadasRecupera = r.Faltas_Justificadas
        P.FaltasInJustificadasRecupera = r.Faltas_Injustificadas
        P.Save(UtilizadorLOG)
        Return P.Pk_EstatutoAlunoProvasRecuperacao
    End Function
    ''' <summary>
    ''' Removes only the recovery row; its link rows are left for the caller to delete.
    ''' </summary>
    Public Sub ApagaEstatutoAlunoProvasRecuperacao(ByVal IDEstatutoProva As Integer)
        ActiveRecord(Of EstatutoAlunoProvasRecuperacao).Delete(IDEstatutoProva)
    End Sub


#Region "   Faltas de uma medida para recuperação"
    ''' <summary>
    ''' Sums the unjustified recovered absences of one curricular matrix over both measure tables.
    ''' With SoFaltasDoAnoLectivo True, only IDMatricula counts. With False, the enrolment list
    ''' comes from DaListaIDsMatriculasCursoAluno for the student and class, so IDAluno and IDTurma
    ''' matter only in that case.
    ''' </summary>
    Public Function DaTotalFaltasRecuperaInjustificadas(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer, ByVal IDTurma As Integer, ByVal IDAluno As Integer, ByVal SoFaltasDoAnoLectivo As Boolean) As Integer
        Dim SommeI As Integer = 0
        Dim SommeP As Integer = 0
        Dim ListaIDMatriculas As New List(Of Integer)
        Dim MatServ As New MatriculaService
        ListaIDMatriculas.Add(IDMatricula)

        If SoFaltasDoAnoLectivo = False Then
            ' Replaces the one-item list, so the given enrolment counts only if the service
            ' includes it.
            ListaIDMatriculas = MatServ.DaListaIDsMatriculasCursoAluno(IDAluno, IDTurma)
        End If

        Dim DtempMedidas As DataSet = DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera) _
                                       .From(EstatutoAlunoMedidasCorrectiva.Schema) _
                                       .Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).In(ListaIDMatriculas) _
                                       .And(EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular).IsEqualTo(IDMatriz) _
                                       .ExecuteDataSet()

        For Each row As DataRow In DtempMedidas.Tables(0).Rows
            ' Null counts are skipped before the implicit numeric conversion, so they neither
            ' throw nor add. Example: corrective rows 2, null and 3 give SommeI 5; one recovery
            ' row of 1 gives SommeP 1, and the method returns 6.
            If row("FaltasInJustificadasRecupera") IsNot System.DBNull.Value Then SommeI += row("FaltasInJustificadasRecupera")
        Next

        Dim DtempProvas As DataSet = DB.Select(EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera) _
                                       .From(EstatutoAlunoProvasRecuperacao.Schema) _
                                       .Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).In(ListaIDMatriculas) _
                                       .And(EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular).IsEqualTo(IDMatriz) _
                                       .ExecuteDataSet()

        For Each row As DataRow In DtempProvas.Tables(0).Rows
            If row("FaltasInJustificadasRecupera") IsNot System.DBNull.Value Then SommeP += row("FaltasInJustificadasRecupera")
        Next

        Return SommeI + SommeP

    End Function
    ''' <summary>
    ''' Single-enrolment variant with no matrix filter. It sums every unjustified recovered absence
    ''' on that enrolment across all curricular matrices and both tables.
    ''' </summary>
    Public Function DaTotalFaltasRecuperaInjustificadas(ByVal IDMatricula As Integer) As Integer
        Dim SommeI As Integer = 0
        Dim SommeP As Integer = 0

        Dim DtempMedidas As DataSet = DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera) _
                                       .From(EstatutoAlunoMedidasCorrectiva.Schema) _
                                       .Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                                       .ExecuteDataSet()

        For Each row As DataRow In DtempMedidas.Tables(0).Rows
            If row("FaltasInJustificadasRecupera") IsNot System.DBNull.Value Then SommeI += row("FaltasInJustificadasRecupera")
        Next

        Dim DtempProvas As DataSet = DB.Select(EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera) _
                                       .From(EstatutoAlunoProvasRecuperacao.Schema) _
                                       .Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                                       .ExecuteDataSet()

        For Each row As DataRow In DtempProvas.Tables(0).Rows
            If row("FaltasInJustificadasRecupera") IsNot System.DBNull.Value Then SommeP += row("FaltasInJustificadasRecupera")
        Next

        Return SommeI + SommeP

    End Function
    ''' <summary>
    ''' Same shape as the five-argument unjustified total but reads FaltasJustificadasRecupera. The
    ''' enrolment-list rule for SoFaltasDoAnoLectivo is identical.
    ''' </summary>
    Public Function DaTotalFaltasRecuperaJustificadas(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer, ByVal IDTurma As Integer, ByVal IDAluno As Integer, ByVal SoFaltasDoAnoLectivo As Boolean) As Integer
        Dim SommeJ As Integer = 0
        Dim SommeP As Integer = 0
        Dim ListaIDMatriculas As New List(Of Integer)
        Dim MatServ As New MatriculaService
        ListaIDMatriculas.Add(IDMatricula)

        If SoFaltasDoAnoLectivo = False Then
            ListaIDMatriculas = MatServ.DaListaIDsMatriculasCursoAluno(IDAluno, IDTurma)
        End If

        Dim DtempMedidas As DataSet = DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera) _
                                       .From(EstatutoAlunoMedidasCorrectiva.Schema) _
                                       .Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).In(ListaIDMatriculas) _
                                       .And(EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular).IsEqualTo(IDMatriz) _
                                       .ExecuteDataSet

        For Each row As DataRow In DtempMedidas.Tables(0).Rows
            ' Example: justified values 4 and null in corrective measures give SommeJ 4; values 1
            ' and 2 in recovery measures give SommeP 3, so the result is 7.
            If row("FaltasJustificadasRecupera") IsNot System.DBNull.Value Then SommeJ += row("FaltasJustificadasRecupera")
        Next

        Dim DtempProvas As DataSet = DB.Select(EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera) _
                                       .From(EstatutoAlunoProvasRecuperacao.Schema) _
                                       .Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).In(ListaIDMatriculas) _
                                       .And(EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular).IsEqualTo(IDMatriz) _
                                       .ExecuteDataSet

        For Each row As DataRow In DtempProvas.Tables(0).Rows
            If row("FaltasJustificadasRecupera") IsNot System.DBNull.Value Then SommeP += row("FaltasJustificadasRecupera")
        Next

        Return SommeJ + SommeP

    End Function
    ''' <summary>
    ''' Justified counterpart of the single-enrolment total: all matrices, both tables, nulls
    ''' skipped.
    ''' </summary>
    Public Function DaTotalFaltasRecuperaJustificadas(ByVal IDMatricula As Integer) As Integer
        Dim SommeJ As Integer = 0
        Dim SommeP As Integer = 0


        Dim DtempMedidas As DataSet = DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera) _
                                       .From(EstatutoAlunoMedidasCorrectiva.Schema) _
                                       .Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                                       .ExecuteDataSet

        For Each row As DataRow In DtempMedidas.Tables(0).Rows
            If row("FaltasJustificadasRecupera") IsNot System.DBNull.Value Then SommeJ += row("FaltasJustificadasRecupera")
        Next

        Dim DtempProvas As DataSet = DB.Select(EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera) _
                                       .From(EstatutoAlunoProvasRecuperacao.Schema) _
                                       .Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                                       .ExecuteDataSet

        For Each row As DataRow In DtempProvas.Tables(0).Rows
            If row("FaltasJustificadasRecupera") IsNot System.DBNull.Value Then SommeP += row("FaltasJustificadasRecupera")
        Next

        Return SommeJ + SommeP

    End Function
#End Region

#Region "   Rotinas associadas a Medidas Corretivas Recuperação de faltas por Sumário   "
    ''' <summary>
    ''' Returns the curricular matrices (keys) and discipline names (values) where the enrolment has
    ''' absence time slots of the fault types in _tipoFalta within the given class. The query
    ''' builder produces the join chain, a hand-written WHERE is appended, and the text runs through
    ''' UtilService.GetDataSet on the provider's default connection.
    ''' </summary>
    Public Function GetMatrizesCurricularesSumariosParaRecuperar(ByVal FKMatricula As Integer, ByVal FKTurma As Integer) As Dictionary(Of Integer, String)

        Dim Lista As New Dictionary(Of Integer, String)
        Dim Dtemp As DataSet
        Dim UTilSubSonic As New UtilService
        Dim _tipoFalta As String
        Dim Query As String
        Dim Designacao As String
        Dim IDMatrizCurricularRow As Integer

        'faltas justificadas ou injustificadas
        _tipoFalta = "(1, 4)"
        'Tabelas e Select Distinct
        Query = DB.Select("DISTINCT " & MatrizCurricular.Columns.Pk_MatrizCurricular, Disciplina.Columns.NomeExtenso).From(LinhaMatriculaFaltum.Schema) _
        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
        .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
        .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement

        'WHERE
        Query = Query & "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & FKMatricula & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & FKTurma & ") AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & _tipoFalta & ")  "

        ' The WHERE text is appended directly after the generated statement, so the join chain
        ' must not gain a WHERE of its own. The fault types enter as the literal IN list held in
        ' _tipoFalta.
        Dtemp = UTilSubSonic.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Query)

        For Each ROwTemp As DataRow In Dtemp.Tables(0).Rows
            ' DISTINCT works on the matrix and name pair, so a matrix could still come back twice
            ' with different names. The ContainsKey check keeps the first name and avoids the
            ' duplicate-key exception Dictionary.Add would raise.
            IDMatrizCurricularRow = ROwTemp.Try("PK_MatrizCurricular", 0)
            Designacao = ROwTemp.Try(Of String)("NomeExtenso", "")

            If Lista.ContainsKey(IDMatrizCurricularRow) = False Then
                Lista.Add(IDMatrizCurricularRow, Designacao)
            End If
        Next

        Return Lista
    End Function

    ''' <summary>
    ''' Lists the absence time slots of one enrolment and curricular matrix, each paired with the
    ''' lesson summary given on the same date and time slot, so they can be attached to a measure.
    ''' With dtoMedida Nothing, it lists every slot not yet linked to any measure. With a measure
    ''' passed, it limits faults and summaries by the measure date and keeps slots that are unlinked
    ''' or linked to that measure, marking the latter with LinkParaMedida.
    ''' </summary>
    Public Function GetFaltasSumariosParaRecuperar(ByVal FKMatricula As Integer, ByVal FKTurma As Integer, ByVal FKMatrizCurricular As Integer, ByVal dtoMedida As DTOMedidasCorretivasRecuperacao, ByVal OrdemANQModulos As Boolean, ByVal TodosAnosDoCurso As Boolean) As List(Of DTOMedidasCorretRecupSumariosFaltas)
        Dim Lista As New List(Of DTOMedidasCorretRecupSumariosFaltas)
        Dim DtempFaltas As DataSet, DtempMedidasProvas As DataSet, Dtemp As New DataSet
        Dim UTilSubSonic As New UtilService
        Dim SQLMenoresIgual As String
        Dim SqlTemp As String
        Dim SQLMedidas As String
        Dim SQLProvas As String
        Dim Codigo As String
        Dim DescricaoModulo As String
        Dim _tipoFalta As String
        Dim Query As String
        ' True when no measure is passed. The kind of a passed measure is read from
        ' dtoMedida.Media_Corretiva further down, not from this flag.
        Dim MediaCorretiva As Boolean = dtoMedida Is Nothing
        Dim ListaMatriculasAno As New List(Of Integer)
        Dim ListaTurmasAno As New List(Of Integer)
        Dim ListaOfertaTurnoAno As New List(Of Integer)
        Dim MatrServ As New MatriculaService
        Dim MatrizObj As MatrizCurricular
        Dim MatriculaObj As Matricula
        Dim MatriculaServ As MatriculaService
        Dim TurmaServ As TurmaService
        Dim TurmaObj As Turma
        ' The student's shift offer for this matrix. The single-year summary filter uses it to
        ' accept summaries whose Fk_OfertaTurno is 0 or this value.
        Dim IDOfertaTurno As Integer = MatrServ.getPKOfertaTurno(FKMatricula, FKMatrizCurricular)

        'faltas justificadas ou injustificadas
        _tipoFalta = "(1, 4)"
        ' In whole-course mode, the class, enrolment and shift-offer lists widen the fault and
        ' summary filters across the course years. The shift offers are found from the matrix's
        ' discipline, the enrolment's student and the class's course offer number, which is why
        ' those three records are loaded here.
        If TodosAnosDoCurso Then
            TurmaServ = New TurmaService
            MatriculaServ = New MatriculaService
            ListaTurmasAno = TurmaServ.DaLista3TurmasCurso(FKTurma, 1)
            ListaMatriculasAno = MatriculaServ.getPKsMatricula3Anos(FKMatricula)
            MatriculaObj = New Matricula(FKMatricula)
            MatrizObj = New MatrizCurricular(FKMatrizCurricular)
            TurmaObj = New Turma(FKTurma)
            ListaOfertaTurnoAno = MatriculaServ.getPKsOfertaTurno3AnosAluno(MatrizObj.Fk_Disciplina, MatriculaObj.Fk_Aluno, TurmaObj.NumeroOfertaCurso)
        End If


        ' These subqueries return this enrolment's recovery-measure and corrective-measure keys
        ' for the matrix. They stay single-enrolment even in whole-course mode, so links made by
        ' other enrolments' measures are not in DtempMedidasProvas.
        SQLProvas = "SELECT " & EstatutoAlunoProvasRecuperacao.Columns.Pk_EstatutoAlunoProvasRecuperacao & " "
        SQLProvas = SQLProvas & "FROM " & Tables.EstatutoAlunoProvasRecuperacao & " "
        SQLProvas = SQLProvas & "WHERE (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & " = " & FKMatricula & ") AND ( " & EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular & " = " & FKMatrizCurricular & ") "


        SqlTemp = "SELECT " & EstatutoAlunoMedidasCorrectiva.Columns.Pk_EstatutoAlunoMedidasCorrectivas & " "
        SqlTemp = SqlTemp & "FROM " & Tables.EstatutoAlunoMedidasCorrectiva & " "
        SqlTemp = SqlTemp & "WHERE (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula & " = " & FKMatricula & ") AND ( " & EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular & " = " & FKMatrizCurricular & ") "

        'Sql com devolução de  PKs  sumários relacionados com a medida
        SQLMedidas = DB.Select(EstatutoAlunoSumarioRecupera.Columns.Fk_MediaCorretiva, EstatutoAlunoSumarioRecupera.Columns.Fk_MedidaRecuperacao, EstatutoAlunoSumarioRecupera.Columns.Fk_Sumario, EstatutoAlunoSumarioRecupera.Columns.Fk_LinhaMatriculaFalta). _
                                From(EstatutoAlunoSumarioRecupera.Schema).BuildSqlStatement

        'Sumários já associados a uma medida corretiva
        SQLMedidas = SQLMedidas & "WHERE (" & EstatutoAlunoSumarioRecupera.Columns.Fk_MediaCorretiva & " IN (" & SqlTemp & ")) "
        'Obter sumários já associados medidas e provas recuperação
        SQLMedidas = SQLMedidas & "OR (" & EstatutoAlunoSumarioRecupera.Columns.Fk_MedidaRecuperacao & " IN (" & SQLProvas & ")) "
        'datset com lisats dos sumários já associados a medidas de recuperação
        DtempMedidasProvas = UTilSubSonic.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLMedidas)


        'Sql com devoluçao faltas OUT
        Query = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, LinhaMatriculaFaltum.Columns.DataFalta, _
                          TempoTipoFaltum.Columns.Fk_TipoFalta, TempoTipoFaltum.Columns.Pk_TempoTipoFalta, MatrizCurricular.Columns.Pk_MatrizCurricular, _
                          TipoFaltum.Columns.Letra, TempoTipoFaltum.Columns.Tempo).From(LinhaMatriculaFaltum.Schema) _
        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
        .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
        .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement

        'Sql com devoluçao sumarios
        SQLMedidas = DB.Select(ProfessorSumario.Columns.DataSumario, ProfessorSumario.Columns.Pk_ProfessorSumario, _
                               MatrizCurricular.Columns.Pk_MatrizCurricular, _
                               ProfessorSumario.Columns.Fk_DistribuicaoModulo, AnoLectivoTempoLectivo.Columns.Tempo, _
                               ProfessorSumario.Columns.DescricaoSumario, ModuloCurricular.Columns.Pk_ModuloCurricular, _
                               ModuloCurricular.Columns.Codigo, ModuloCurricular.Columns.Designacao, _
                               MatrizCurricular.Columns.Fk_ComponenteFormacao, DistribuicaoModulo.OrdemColumn.QualifiedName) _
       .From(ProfessorSumario.Schema) _
       .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, _
                  ProfessorSumario.Fk_TempoLectivoColumn) _
       .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
       .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
      .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
      .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
      .BuildSqlStatement


        'WHERE
        If TodosAnosDoCurso Then
            ' Whole-course branch: BuildIN turns the enrolment and class lists into IN lists, so
            ' faults from any of those enrolments and classes in this matrix are returned.
            Query = Query & "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(ListaMatriculasAno, "") & ") AND (" & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & FKMatrizCurricular & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " IN " & UtilService.BuildIN(ListaTurmasAno, "") & ") AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & _tipoFalta & ")  "
        Else
            ' Single-year branch: plain equality on the one enrolment and class.
            Query = Query & "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & FKMatricula & ") AND (" & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & FKMatrizCurricular & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & FKTurma & ") AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & _tipoFalta & ")  "
        End If

        'filtro na Distribuição Modulo , OfertaCurricular, Turma para sumários de turma e de apoio
        If MediaCorretiva = False Then
            ' Only when a measure is passed: faults are limited by date against the measure date,
            ' with the time part removed by .Date, using the condition SQLDateLessOrEqual builds.
            SQLMenoresIgual = "AND (" & UtilService.SQLDateLessOrEqual(LinhaMatriculaFaltum.Columns.DataFalta, UtilService.CDateMinha(dtoMedida.Data_Medida).Date) & ") "
            Query = Query & SQLMenoresIgual
        End If

        If TodosAnosDoCurso Then
            ' Whole-course summaries accept any listed class and only the shift offers in
            ' ListaOfertaTurnoAno, without the extra 0 that the single-year branch adds.
            SQLMedidas = SQLMedidas & "WHERE (" & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaTurmasAno, "") & ") AND (" & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & FKMatrizCurricular & ") AND (" & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaOfertaTurnoAno, "") & ") "
        Else
            ' OfertaCurricular is also joined in this query and has its own Fk_Turma, so the class
            ' column is qualified with the ProfessorSumario table name.
            SQLMedidas = SQLMedidas & "WHERE (" & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " = " & FKTurma & ") AND (" & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & FKMatrizCurricular & ") AND (" & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " IN (0, " & IDOfertaTurno & ")) "
        End If

        If MediaCorretiva = False Then
            ' Summaries get the same date limit as the faults, so a fault can only pair with a
            ' summary inside the same date range.
            SQLMedidas = SQLMedidas & "AND (" & UtilService.SQLDateLessOrEqual(ProfessorSumario.Columns.DataSumario, UtilService.CDateMinha(dtoMedida.Data_Medida).Date) & ") "
        End If
        'GroupBy com order by
        Query = Query & "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & ", " & TempoTipoFaltum.Columns.Fk_TipoFalta & ", " & TempoTipoFaltum.Columns.Pk_TempoTipoFalta & ", " & LinhaMatriculaFaltum.Columns.DataFalta & ", " & MatrizCurricular.Columns.Pk_MatrizCurricular & "," & TempoTipoFaltum.Columns.Tempo & ", " & TipoFaltum.Columns.Letra & " "
        ' The GROUP BY lists every selected column, so it only collapses duplicate rows that the
        ' joins produce. This ORDER BY puts the newest date first and, within a day, orders by
        ' time slot, and the returned list keeps that order.
        Query = Query & "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " DESC, " & TempoTipoFaltum.Columns.Tempo & " ASC"


        'dataSet das Faltas
        DtempFaltas = UTilSubSonic.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Query)
        'dataSet dos Sumários
        Dtemp = UTilSubSonic.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLMedidas)

        ' For each fault slot, the summaries are searched first by time slot and then by matching
        ' short-date text. The first match supplies the topic, summary, module distribution,
        ' module and code. With no match, IDSumario stays 0 and the module fields stay empty, and
        ' the fault is still listed unless the link checks below drop it.
        For Each rowFaltas As DataRow In DtempFaltas.Tables(0).Rows
            Dim CodDisciplina As String
            Dim DataFalta As String
            Dim DataSumario As String
            Dim IDModulo As Integer
            Dim LinkParaMedida As Boolean
            Dim TemaLeccionado As String
            Dim IDSumario As Integer
            Dim IDDistribuicaoModulo As Integer
            Dim NovaLinha As Boolean
            Dim DataSumarioRow As Date
            CodDisciplina = UTilSubSonic.TryGetValue(Of String)(rowFaltas("Letra"), "")
            ' The date is parsed and reformatted so that both fault and summary dates become
            ' short-date strings that the inner loop compares as text. Any time of day is lost in
            ' this step.
            DataSumarioRow = UtilService.CDateMinha(CStr(rowFaltas("DataFalta")))
            DataFalta = DataSumarioRow.ToShortDateString
            TemaLeccionado = ""
            IDSumario = 0
            IDModulo = 0
            Codigo = ""
            DescricaoModulo = ""
            IDDistribuicaoModulo = 0
            LinkParaMedida = False
            ' By default the row is kept; only an existing link to another measure sets this to
            ' False.
            NovaLinha = True


            ' Tempo is converted to an integer slot number, so the filter is numeric. Dtemp holds
            ' summaries for every date in range, which is why the date is checked inside the loop.
            For Each rowSumarios As DataRow In Dtemp.Tables(0).Select("Tempo = " & CInt(rowFaltas("Tempo")) & "") 'estes selects permitem preenchimento das iniciais e limpar filtragem  
                Dim DataSumarioRowTemp As Date
                DataSumarioRowTemp = UtilService.CDateMinha(CStr(rowSumarios("DataSumario")))
                DataSumario = DataSumarioRowTemp.ToShortDateString


                If DataFalta = DataSumario Then
                    TemaLeccionado = rowSumarios.Try(Of String)("DescricaoSumario", "")
                    IDSumario = rowSumarios.Try("Pk_ProfessorSumario", 0)
                    IDDistribuicaoModulo = rowSumarios.Try("FK_DistribuicaoModulo", 0)
                    IDModulo = rowSumarios.Try("PK_ModuloCurricular", 0)
                    ' OrdemANQModulos chooses what fills Codigo: the module's Codigo column or the
                    ' distribution's Ordem column, both read as text.
                    If OrdemANQModulos Then
                        Codigo = rowSumarios.Try(Of String)("Codigo", "")
                    Else
                        Codigo = rowSumarios.Try(Of String)("Ordem", "")
                    End If

                    DescricaoModulo = rowSumarios.Try(Of String)("Designacao", "")
                    ' Stops at the first summary with the same date, so when two summaries share a
                    ' date and slot, the one earlier in the result set wins.
                    Exit For
                End If
            Next


            If MediaCorretiva Then
                ' No measure passed: any link between this summary and fault line hides the fault.
                ' When no summary matched, the lookup uses FK_Sumario = 0, so only links saved
                ' with summary 0 hide that fault.
                If DtempMedidasProvas.Tables(0).Select("FK_Sumario = " & IDSumario & " AND " & "FK_LinhaMatriculaFalta = " & CInt(rowFaltas("Pk_LinhaMatriculaFalta")) & "").Length <> 0 Then Continue For

            Else
                'ciclo que verifica se a linha da falta já se encontra associada a uma media ou provserecuperação e associada ao sumario
                'deste modo permite fazer filtragem do sumario, e apresentar os numpers corresponde a cada falta(media ou prova de recup)
                For Each rowMedidas As DataRow In DtempMedidasProvas.Tables(0).Select("FK_Sumario = " & IDSumario & " AND " & "FK_LinhaMatriculaFalta = " & CInt(rowFaltas("Pk_LinhaMatriculaFalta")) & "")

                    ' Every path through this loop exits after the first link row, so only the
                    ' first link found for the summary and fault line decides. A link to this
                    ' measure with the same kind sets LinkParaMedida and keeps the row; any other
                    ' link sets NovaLinha False and drops it. The kind test matters because both
                    ' tables' keys can repeat numbers.
                    If CInt(rowMedidas("Fk_MediaCorretiva")) = dtoMedida.PK_MedidasCorrectivaRecuperacao And dtoMedida.Media_Corretiva = True Then
                        LinkParaMedida = True
                        Exit For
                    End If
                    If CInt(rowMedidas("Fk_MedidaRecuperacao")) = dtoMedida.PK_MedidasCorrectivaRecuperacao And dtoMedida.Media_Corretiva = False Then
                        LinkParaMedida = True
                        Exit For
                    End If
                    NovaLinha = False
                    Exit For
                Next
            End If
            ' The Then branch is empty, so rows with NovaLinha False are simply not added.
            If NovaLinha = False Then

            Else

                ' The fault's Letra goes after the fault type, and LinkParaMedida comes last,
                ' telling the caller which rows are already attached to the measure being edited.
                Lista.Add(New DTOMedidasCorretRecupSumariosFaltas(0, 0, IDSumario, IDDistribuicaoModulo, IDModulo, _
                                                                  Codigo, DescricaoModulo, DataFalta, TemaLeccionado, _
                                                                  rowFaltas("Pk_LinhaMatriculaFalta"), rowFaltas("Pk_TempoTipoFalta"), rowFaltas("FK_TipoFalta"), CodDisciplina, LinkParaMedida))
            End If
        Next

        Return Lista
    End Function


    ''' <summary>
    ''' Saves a measure of either kind together with the fault lines chosen for it, and brings its
    ''' links in line with that selection. Order matters: the measure is saved first so its key
    ''' exists, then each link is saved with that key, then the measure's links not saved in this
    ''' call are deleted. The unused kind's key should be 0, because both keys are written to every
    ''' link row.
    ''' </summary>
    Public Sub SaveMedidaCorretivaRecuperacao(ByVal IDTurma As Integer, ByVal IDMatricula As Integer, ByVal IDMAtriz As Integer, _
                                              ByVal MedidaCorretiva As Boolean, ByVal PKMedidaCorret As Integer, ByVal PKMedidaRecup As Integer, _
                                              ByVal DataMedida As Date, ByVal DescricaoModalidade As String, ByVal Avaliacao As String, _
                                              ByVal ldto As List(Of DTOMedidasCorretRecupSumariosFaltas), ByVal UtilizadorLOG As String)

        Dim DTemp As DataSet
        Dim ListaPKsMedSumarios As List(Of Integer)

        Dim LinhasI, LinhasJ As Integer
        LinhasI = 0
        LinhasJ = 0
        For Each dtoSumFaltas As DTOMedidasCorretRecupSumariosFaltas In ldto
            Select Case UCase(dtoSumFaltas.Tipo_Falta)
                Case "I"
                    LinhasI += 1
                Case "J"
                    LinhasJ += 1
            End Select
        Next


        If MedidaCorretiva Then
            ' The class and discipline are 0 and the name is empty because
            ' SaveEstatutoAlunoMedidasCorretivas reads none of them. The date passes through its
            ' short-date text and is parsed back in that method.
            Dim dtoMedidaCorr As New DTOEstatoAlunoMedidasCorr(PKMedidaCorret, IDMatricula, 0, DataMedida.ToShortDateString, _
                                                               IDMAtriz, 0, "", DescricaoModalidade, Avaliacao, LinhasJ, LinhasI)
            ' The parameter is overwritten with the saved key, which the links below use; it
            ' becomes 0 when IDMAtriz is 0 and nothing is saved.
            PKMedidaCorret = SaveEstatutoAlunoMedidasCorretivas(dtoMedidaCorr, UtilizadorLOG)
        Else
            Dim dtoProvaRecup As New DTOEstatutoAlunoProvaRecup(PKMedidaRecup, IDMatricula, _
                                                                0, DataMedida.ToShortDateString, IDMAtriz, 0, "", _
                                                                DescricaoModalidade, Avaliacao, LinhasJ, LinhasI)
            PKMedidaRecup = SaveEstatutoAlunosProvasRecuperacao(dtoProvaRecup, UtilizadorLOG)
        End If

        'se sair daqui PK= 0 significa que não guardou a media.
        If PKMedidaCorret = 0 And PKMedidaRecup = 0 Then
            ' Exits only when both keys are 0, which happens when nothing was saved and the caller
            ' passed 0 for the other kind; in that case no links are written or removed.
            Exit Sub
        End If

        ListaPKsMedSumarios = New List(Of Integer)
        'ciclo para guardar as faltas associadas a uma media
        For Each dtoSumFaltas As DTOMedidasCorretRecupSumariosFaltas In ldto
            ' Each link is built from the item's PK_MedidaCorretSumarioFaltas, so an item with an
            ' existing link key updates that row, and one with key 0 becomes a new row.
            Dim ES As New EstatutoAlunoSumarioRecupera(dtoSumFaltas.PK_MedidaCorretSumarioFaltas)
            ES.Fk_MediaCorretiva = PKMedidaCorret
            ES.Fk_MedidaRecuperacao = PKMedidaRecup
            ES.Fk_Sumario = dtoSumFaltas.FK_Sumario
            ES.Fk_LinhaMatriculaFalta = dtoSumFaltas.FK_LinhaMatriculaFalta
            ES.Fk_TempoTipoFalta = dtoSumFaltas.FK_TempoTipoFalta
            ES.Save(UtilizadorLOG)
            ' Keys are read after Save so that newly inserted links join the list of links to keep
            ' during the cleanup below.
            ListaPKsMedSumarios.Add(ES.Pk_EstatutoAlunoSumarioRecupera)
        Next

        ' Adding -1 keeps the NOT IN list non-empty. When ldto is empty, the list is just {-1}, so
        ' every link of the measure whose key is not -1 is selected for deletion.
        If ListaPKsMedSumarios.Count = 0 Then ListaPKsMedSumarios.Add(-1)

        'DTemp com todas as linhas de dataSet já associadas a media de correctiva e que resultem da media corrente associada.
        DTemp = New DataSet
        ' Example: a measure with links 10, 11 and 12, saved again with items keyed 10 and 12,
        ' keeps those two links and deletes 11.
        If MedidaCorretiva Then
            DTemp = DB.Select(EstatutoAlunoSumarioRecupera.Columns.Pk_EstatutoAlunoSumarioRecupera) _
             .From(EstatutoAlunoSumarioRecupera.Schema) _
             .Where(EstatutoAlunoSumarioRecupera.Columns.Fk_MediaCorretiva).IsEqualTo(PKMedidaCorret) _
             .And(EstatutoAlunoSumarioRecupera.Columns.Pk_EstatutoAlunoSumarioRecupera).NotIn(ListaPKsMedSumarios) _
             .ExecuteDataSet
        Else
            DTemp = DB.Select(EstatutoAlunoSumarioRecupera.Columns.Pk_EstatutoAlunoSumarioRecupera) _
                .From(EstatutoAlunoSumarioRecupera.Schema) _
                .Where(EstatutoAlunoSumarioRecupera.Columns.Fk_MedidaRecuperacao).IsEqualTo(PKMedidaRecup) _
                .And(EstatutoAlunoSumarioRecupera.Columns.Pk_EstatutoAlunoSumarioRecupera).NotIn(ListaPKsMedSumarios) _
                .ExecuteDataSet
        End If


        For Each row As DataRow In DTemp.Tables(0).Rows
            ActiveRecord(Of EstatutoAlunoSumarioRecupera).Delete(CInt(row("Pk_EstatutoAlunoSumarioRecupera")))
        Next

    End Sub

    ''' <summary>
    ''' Writes the log entry first, then deletes the measure row from the table chosen by the
    ''' Media_Corretiva flag, and finally every link row whose matching foreign-key column holds the
    ''' measure's key. The IP address is used only in the log entry.
    ''' </summary>
    Public Sub DeleteMedidaCorretivaRecuperacao(ByVal dto As DTOMedidasCorretivasRecuperacao, ByVal UtilizadorLog As String, ByVal EnderecoIP As String)

        Dim ServLog As New LogService

        ServLog.SaveLog("APAGOU MEDIDA CORRETIVA_RECUPERACAO", EnderecoIP, "Apagou Registo PK:" & dto.PK_MedidasCorrectivaRecuperacao & ", FKMatriz:" & dto.FK_MatrizCurricular & ", FKMatricula:" & dto.FK_Matricula & "", "", Nothing, UtilizadorLog)

        If dto.Media_Corretiva Then
            ApagaEstatutoAlunoMedidasCorrectivas(dto.PK_MedidasCorrectivaRecuperacao)
            ' Deletes by column value rather than by key, which removes all links of this measure.
            ' The other kind's column is not used, because keys from the two tables can repeat
            ' numbers.
            ActiveRecord(Of EstatutoAlunoSumarioRecupera).Delete(EstatutoAlunoSumarioRecupera.Columns.Fk_MediaCorretiva, dto.PK_MedidasCorrectivaRecuperacao)
        Else
            ApagaEstatutoAlunoProvasRecuperacao(dto.PK_MedidasCorrectivaRecuperacao)
            ActiveRecord(Of EstatutoAlunoSumarioRecupera).Delete(EstatutoAlunoSumarioRecupera.Columns.Fk_MedidaRecuperacao, dto.PK_MedidasCorrectivaRecuperacao)
        End If
    End Sub

    ''' <summary>
    ''' Lists the fault lines already linked to measures of one enrolment and curricular matrix,
    ''' each with its summary date, time slot and module, and all marked as linked. With
    ''' VerificaTodosAnos, the student and class are found from the enrolment and the lookup covers
    ''' every enrolment DaListaIDsMatriculasCursoAluno returns, falling back to the given enrolment
    ''' when that list is empty.
    ''' </summary>
    Public Function GetFaltasSumariosRecuperou(ByVal FKMatricula As Integer, ByVal FKMatrizCurricular As Integer, ByVal VerificaTodosAnos As Boolean) As List(Of DTOMedidasCorretRecupSumariosFaltas)
        Dim L As New List(Of DTOMedidasCorretRecupSumariosFaltas)
        Dim DtempSumariosRecuperados As DataSet, DTemp As DataSet
        Dim ListaPKsSumAssMedidas As List(Of Integer)
        Dim ListaMatriculas As List(Of Integer)
        Dim MatricServ As New MatriculaService

        Dim UtilServ As New UtilService

        Dim SqlSAR As String = "", SQLMR As String, SqlMC As String

        'Ver se o sumário de faltas anteriores está associado também a anos anteriores.
        Dim DtempAluno As DataSet
        Dim IDAluno As Integer = 0
        Dim IDTurma As Integer = 0
        ListaMatriculas = New Integer() {FKMatricula}.ToList

        If VerificaTodosAnos Then
            DtempAluno = DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno, OfertaCurricular.Columns.Fk_Turma) _
                       .From(Matricula.Schema) _
                       .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                       .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                       .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                       .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(FKMatricula) _
                       .ExecuteDataSet

            ' Only the first row is read, so if the enrolment has lines in more than one class,
            ' the class used depends on row order. With no rows, IDAluno and IDTurma stay 0 when
            ' the service is called.
            For Each row As DataRow In DtempAluno.Tables(0).Rows
                IDAluno = row.Try("FK_Aluno", 0)
                IDTurma = row.Try("FK_Turma", 0)
                Exit For
            Next

            ListaMatriculas = MatricServ.DaListaIDsMatriculasCursoAluno(IDAluno, IDTurma)
            If ListaMatriculas.Count = 0 Then ListaMatriculas.Add(FKMatricula)
        End If

        'querys para obtenção de sumários já associados a medidas
        SQLMR = "SELECT " & EstatutoAlunoProvasRecuperacao.Columns.Pk_EstatutoAlunoProvasRecuperacao & " "
        SQLMR = SQLMR & "FROM " & Tables.EstatutoAlunoProvasRecuperacao & " "

        SQLMR = SQLMR & "WHERE (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & " IN " & _
        UtilService.BuildIN(ListaMatriculas, "") & ") AND ( " & EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular & " = " & _
        FKMatrizCurricular & ") "


        SqlMC = "SELECT " & EstatutoAlunoMedidasCorrectiva.Columns.Pk_EstatutoAlunoMedidasCorrectivas & " "
        SqlMC = SqlMC & "FROM " & Tables.EstatutoAlunoMedidasCorrectiva & " "

        SqlMC = SqlMC & "WHERE (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula & " IN " & _
                         UtilService.BuildIN(ListaMatriculas, "") & _
                        ") AND ( " & EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular & " = " & _
                        FKMatrizCurricular & ") "

        'Sql com devoluçao faltas já associadas
        SqlSAR = DB.Select(EstatutoAlunoSumarioRecupera.Columns.Pk_EstatutoAlunoSumarioRecupera) _
                                .From(EstatutoAlunoSumarioRecupera.Schema).BuildSqlStatement

        ' OR combines both key sets, so links of either kind come back in one query, limited to
        ' the listed enrolments and this matrix.
        SqlSAR = SqlSAR & "WHERE (" & EstatutoAlunoSumarioRecupera.Columns.Fk_MediaCorretiva & " IN (" & SqlMC & ")) "
        SqlSAR = SqlSAR & "OR (" & EstatutoAlunoSumarioRecupera.Columns.Fk_MedidaRecuperacao & " IN (" & SQLMR & ")) "


        'dataset com lisats dos sumários já associados a medidas de recuperação
        DtempSumariosRecuperados = UtilServ.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, _
                                                       SqlSAR)

        ListaPKsSumAssMedidas = New List(Of Integer)
        'ciclo para criar uma lista com PKs dos sumários que não podem aparecer para recuperar
        'visto já terem sido recuperados
        If DtempSumariosRecuperados.Tables(0).Rows.Count > 0 Then
            ' Distinct(...).ToList is called only when rows exist. Adding -1 afterwards for an
            ' empty result keeps the IN list below from being empty.
            ListaPKsSumAssMedidas = DtempSumariosRecuperados.Tables(0).Distinct("Pk_EstatutoAlunoSumarioRecupera").ToList
        End If
        If ListaPKsSumAssMedidas.Count = 0 Then ListaPKsSumAssMedidas.Add(-1)

        ' The inner joins keep only links whose time slot, summary, module distribution and module
        ' rows all exist, so a link saved with summary 0 does not appear in this list.
        DTemp = DB.Select(EstatutoAlunoSumarioRecupera.Columns.Fk_MediaCorretiva, _
                                   EstatutoAlunoSumarioRecupera.Columns.Fk_MedidaRecuperacao, _
                                   EstatutoAlunoSumarioRecupera.Columns.Fk_Sumario, _
                                   EstatutoAlunoSumarioRecupera.Columns.Fk_LinhaMatriculaFalta, _
                                   ProfessorSumario.Columns.DataSumario, TempoTipoFaltum.Columns.Fk_TipoFalta, _
                                   TempoTipoFaltum.Columns.Pk_TempoTipoFalta, TempoTipoFaltum.Columns.Tempo, _
                                   ProfessorSumario.Columns.Fk_DistribuicaoModulo, _
                                   ModuloCurricular.Columns.Pk_ModuloCurricular, _
                                   ModuloCurricular.Columns.Codigo, ModuloCurricular.Columns.Designacao) _
       .From(EstatutoAlunoSumarioRecupera.Schema) _
          .InnerJoin(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, EstatutoAlunoSumarioRecupera.Fk_TempoTipoFaltaColumn) _
          .InnerJoin(ProfessorSumario.Pk_ProfessorSumarioColumn, EstatutoAlunoSumarioRecupera.Fk_SumarioColumn) _
          .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
          .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
        .Where(EstatutoAlunoSumarioRecupera.Columns.Pk_EstatutoAlunoSumarioRecupera).In(ListaPKsSumAssMedidas) _
        .ExecuteDataSet()

        Dim FKSumario As Integer
        Dim FKDistribuicaoModulo As Integer
        Dim FKModuloCurricular As Integer
        Dim Codigo As String
        Dim Designacao As String
        Dim DataDoSumario As String
        Dim Tempo As String
        Dim MarcaParaMedida As Boolean
        Dim NovaLinha As Boolean

        For Each row As DataRow In DTemp.Tables(0).Rows

            Tempo = UtilServ.TryGetValue(Of String)(row("Tempo"), "0")
            DataDoSumario = UtilServ.TryGetValue(Of String)(row("DataSumario"), "")
            FKSumario = UtilServ.TryGetValue(Of Integer)(row("FK_Sumario"), 0)
            FKModuloCurricular = UtilServ.TryGetValue(Of Integer)(row("PK_ModuloCurricular"), 0)
            Codigo = UtilServ.TryGetValue(Of String)(row("Codigo"), "")
            Designacao = UtilServ.TryGetValue(Of String)(row("Designacao"), "")
            FKDistribuicaoModulo = UtilServ.TryGetValue(Of Integer)(row("Fk_DistribuicaoModulo"), 0)
            MarcaParaMedida = False
            NovaLinha = True

            ' The topic is left empty and the last argument True marks every row as already
            ' linked. The date shown is the summary date, parsed and reformatted as short-date
            ' text.
            L.Add(New DTOMedidasCorretRecupSumariosFaltas(0, 0, FKSumario, FKDistribuicaoModulo, FKModuloCurricular, _
                                                          Codigo, Designacao, _
                                                          UtilService.CDateMinha(DataDoSumario).ToShortDateString, _
                                                          "", row("Fk_LinhaMatriculaFalta"), _
                                                          row("PK_TempoTipoFalta"), row("FK_TipoFalta"), _
                                                          Tempo, True))
        Next


        Return L
    End Function

    ''' <summary>
    ''' Class-wide version for one curricular matrix. It collects the links of measures that belong
    ''' to any enrolment with a line enrolment in a class whose course offer number equals
    ''' NumeroOfertaTurma, and returns each link with the enrolment that owns its fault line.
    ''' </summary>
    Public Function GetFaltasSumariosRecuperou(ByVal NumeroOfertaTurma As Integer, ByVal FKMatrizCurricular As Integer) As List(Of DTOMedidasCorretRecupSumariosFaltas)
        Dim L As New List(Of DTOMedidasCorretRecupSumariosFaltas)
        Dim DtempSumariosRecuperados As DataSet, DTemp As DataSet
        Dim ListaPKsSumAssMedidas As List(Of Integer)
        Dim SqlSAR As String = "", SQLMR As String, SqlMC As String
        Dim UtilServ As New UtilService


        'querys para obtenção de sumários já associados a medidas
        SQLMR = "SELECT DISTINCT " & EstatutoAlunoProvasRecuperacao.Columns.Pk_EstatutoAlunoProvasRecuperacao & " "
        ' DISTINCT is needed because reaching the measures through line enrolments gives one row
        ' per line enrolment of the student, repeating each measure key.
        SQLMR = SQLMR & "FROM " & Tables.OfertaTurno & " INNER JOIN "
        SQLMR = SQLMR & Tables.LinhaMatricula & " ON " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " = " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
        SQLMR = SQLMR & Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN "
        SQLMR = SQLMR & Tables.Turma & " ON " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN "

        SQLMR = SQLMR & Tables.EstatutoAlunoProvasRecuperacao & " ON " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & EstatutoAlunoProvasRecuperacao.Fk_MatriculaColumn.QualifiedName & " "

        SQLMR = SQLMR & "WHERE (" & Turma.NumeroOfertaCursoColumn.QualifiedName & " = " & NumeroOfertaTurma & ") AND ( " & EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular & " = " & FKMatrizCurricular & ") "


        SqlMC = "SELECT DISTINCT " & EstatutoAlunoMedidasCorrectiva.Columns.Pk_EstatutoAlunoMedidasCorrectivas & " "
        SqlMC = SqlMC & "FROM " & Tables.OfertaTurno & " INNER JOIN "
        SqlMC = SqlMC & Tables.LinhaMatricula & " ON " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " = " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
        SqlMC = SqlMC & Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN "
        SqlMC = SqlMC & Tables.Turma & " ON " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN "
        SqlMC = SqlMC & Tables.EstatutoAlunoMedidasCorrectiva & " ON " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & EstatutoAlunoMedidasCorrectiva.Fk_MatriculaColumn.QualifiedName & " "
        SqlMC = SqlMC & "WHERE (" & Turma.NumeroOfertaCursoColumn.QualifiedName & " = " & NumeroOfertaTurma & ") AND ( " & EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular & " = " & FKMatrizCurricular & ") "


        'Sql com devoluçao faltas já associadas
        SqlSAR = DB.Select(EstatutoAlunoSumarioRecupera.Columns.Pk_EstatutoAlunoSumarioRecupera) _
                                .From(EstatutoAlunoSumarioRecupera.Schema).BuildSqlStatement

        SqlSAR = SqlSAR & "WHERE (" & EstatutoAlunoSumarioRecupera.Columns.Fk_MediaCorretiva & " IN (" & SqlMC & ")) "
        SqlSAR = SqlSAR & "OR (" & EstatutoAlunoSumarioRecupera.Columns.Fk_MedidaRecuperacao & " IN (" & SQLMR & ")) "


        'dataset com lisats dos sumários já associados a medidas de recuperação
        DtempSumariosRecuperados = UtilServ.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SqlSAR)

        ListaPKsSumAssMedidas = New List(Of Integer)
        'ciclo para criar uma lista com PKs dos sumários que não podem aparecer para recuperar
        'visto já terem sido recuperados
        If DtempSumariosRecuperados.Tables(0).Rows.Count > 0 Then
            ListaPKsSumAssMedidas = DtempSumariosRecuperados.Tables(0).Distinct("Pk_EstatutoAlunoSumarioRecupera").ToList
        End If
        If ListaPKsSumAssMedidas.Count = 0 Then ListaPKsSumAssMedidas.Add(-1)

        ' Unlike the single-enrolment overload, this query also joins the fault line and its line
        ' enrolment, so Fk_Matricula comes from the enrolment that owns the fault. Links whose
        ' fault line is gone are dropped by that inner join.
        DTemp = DB.Select(LinhaMatricula.Columns.Fk_Matricula, EstatutoAlunoSumarioRecupera.Columns.Fk_MediaCorretiva, _
                                   EstatutoAlunoSumarioRecupera.Columns.Fk_MedidaRecuperacao, _
                                   EstatutoAlunoSumarioRecupera.Columns.Fk_Sumario, _
                                   EstatutoAlunoSumarioRecupera.Columns.Fk_LinhaMatriculaFalta, _
                                   ProfessorSumario.Columns.DataSumario, TempoTipoFaltum.Columns.Fk_TipoFalta, _
                                   TempoTipoFaltum.Columns.Pk_TempoTipoFalta, TempoTipoFaltum.Columns.Tempo, _
                                   ProfessorSumario.Columns.Fk_DistribuicaoModulo, _
                                  ModuloCurricular.Columns.Pk_ModuloCurricular, _
                                   ModuloCurricular.Columns.Codigo, ModuloCurricular.Columns.Designacao) _
          .From(EstatutoAlunoSumarioRecupera.Schema) _
              .InnerJoin(LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn, EstatutoAlunoSumarioRecupera.Fk_LinhaMatriculaFaltaColumn) _
         .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
          .InnerJoin(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, EstatutoAlunoSumarioRecupera.Fk_TempoTipoFaltaColumn) _
          .InnerJoin(ProfessorSumario.Pk_ProfessorSumarioColumn, EstatutoAlunoSumarioRecupera.Fk_SumarioColumn) _
          .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
          .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
        .Where(EstatutoAlunoSumarioRecupera.Columns.Pk_EstatutoAlunoSumarioRecupera).In(ListaPKsSumAssMedidas) _
        .ExecuteDataSet()

        Dim dataMedida As String
        Dim FKMatricula As Integer
        Dim FKSumario As Integer
        Dim FKDistribuicaoModulo As Integer
        Dim FKModuloCurricular As Integer
        Dim Codigo As String
        Dim Designacao As String
        Dim Tempo As String
        Dim MarcaParaMedida As Boolean
        Dim NovaLinha As Boolean


        For Each row As DataRow In DTemp.Tables(0).Rows
            ' The enrolment read here fills the first DTO slot, which the single-enrolment
            ' overload leaves at 0.
            FKMatricula = UtilServ.TryGetValue(Of Integer)(row("Fk_Matricula"), 0)
            Tempo = UtilServ.TryGetValue(Of String)(row("Tempo"), "0")
            dataMedida = UtilServ.TryGetValue(Of String)(row("DataSumario"), "")
            FKSumario = UtilServ.TryGetValue(Of Integer)(row("FK_Sumario"), 0)
            FKModuloCurricular = UtilServ.TryGetValue(Of Integer)(row("PK_ModuloCurricular"), 0)
            Codigo = UtilServ.TryGetValue(Of String)(row("Codigo"), "")
            Designacao = UtilServ.TryGetValue(Of String)(row("Designacao"), "")
            FKDistribuicaoModulo = UtilServ.TryGetValue(Of Integer)(row("Fk_DistribuicaoModulo"), 0)
            MarcaParaMedida = False
            NovaLinha = True

            L.Add(New DTOMedidasCorretRecupSumariosFaltas(FKMatricula, 0, FKSumario, FKDistribuicaoModulo, FKModuloCurricular, _
                                                          Codigo, Designacao, _
                                                          UtilService.CDateMinha(dataMedida).ToShortDateString, _
                                                          "", row("Fk_LinhaMatriculaFalta"), _
                                                          row("PK_TempoTipoFalta"), row("FK_TipoFalta"), _
                                                          Tempo, True))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Builds a report table of recovered absences for one enrolment between two dates, with one
    ''' row per curricular matrix and measure kind. Recovery rows, tagged "PR", come first, then
    ''' corrective rows, tagged "MC". A matrix with both kinds appears twice, because totals are not
    ''' merged across kinds.
    ''' </summary>
    Public Function GetDataTableTotalFaltasRecuperadas(ByVal IdMatricula As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As DataTable

        Dim Dt As DataSet
        Dim DtTemp As DataTable
        Dim UtilServ As New UtilService

        Dim S As String = ""

        DtTemp = New DataTable
        Dt = New DataSet

        ' Columns are added in the order that the positional Rows.Add calls below fill them, so
        ' adding or moving a column here must be matched in both calls.
        DtTemp.Columns.Add("IDMatricula", GetType(Integer))
        DtTemp.Columns.Add("IDMatriz", GetType(Integer))
        DtTemp.Columns.Add("IDComponenteFormacao", GetType(Integer))
        DtTemp.Columns.Add("IDGrupoOpcaoDisciplinar", GetType(Integer))
        DtTemp.Columns.Add("Disciplina", GetType(String))
        DtTemp.Columns.Add("TipoMedida", GetType(String))
        DtTemp.Columns.Add("TotalFI", GetType(Integer))
        DtTemp.Columns.Add("TotalFJ", GetType(Integer))
        DtTemp.Columns.Add("TotalFaltas", GetType(Integer))


        DtTemp.AcceptChanges()

        Dim FKMatrizCurricular As Integer

        Dim TotalI As Integer
        Dim TotalJ As Integer

        ' SUM runs per matrix, grouped with its component, option group and discipline name. .Date
        ' strips the time from both bounds before SQLIsBetween builds the range condition.
        S = "SELECT " & EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn.QualifiedName & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " & Disciplina.Columns.NomeExtenso & ",  SUM(" & EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera & ") AS TotalI, SUM(" & EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera & ") AS TotalJ  "
        S = S & "FROM " & Tables.EstatutoAlunoProvasRecuperacao & " INNER JOIN "
        S = S & " " & Tables.MatrizCurricular & " ON " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = " & EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn.QualifiedName & " INNER JOIN "
        S = S & " " & Tables.Disciplina & " ON " & Disciplina.Pk_DisciplinaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " "
        S = S & "WHERE (" & EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula & " = " & IdMatricula & ") AND " & UtilService.SQLIsBetween(EstatutoAlunoProvasRecuperacao.Columns.Data, DataInicio.Date, DataFim.Date) & "  "
        S = S & "GROUP BY " & EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn.QualifiedName & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " & Disciplina.Columns.NomeExtenso & " "

        Dt = UtilServ.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, S)

        For Each row As DataRow In Dt.Tables(0).Rows
            ' Example: two recovery rows on matrix 5 with unjustified 2 and 1 and justified 0 and
            ' 3 give TotalI 3, TotalJ 3 and TotalFaltas 6. 0 is the fallback given to Try for sums
            ' that may come back null.
            FKMatrizCurricular = row.Try("Fk_MatrizCurricular", 0)
            TotalJ = row.Try("TotalJ", 0)
            TotalI = row.Try("TotalI", 0)

            DtTemp.Rows.Add(IdMatricula, FKMatrizCurricular, row.Try("Fk_ComponenteFormacao", 0), row.Try("Fk_GrupoOpcaoDisciplinar", 0), row.Try(Of String)("NomeExtenso", ""), "PR", TotalI, TotalJ, TotalI + TotalJ)
        Next

        ' AcceptChanges marks the added rows as unchanged, so the table is returned without
        ' pending row states.
        DtTemp.AcceptChanges()
        'Faltas Media Corretiva


        S = "SELECT " & EstatutoAlunoMedidasCorrectiva.Fk_MatrizCurricularColumn.QualifiedName & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " & Disciplina.Columns.NomeExtenso & ", SUM(" & EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera & ") AS TotalI, SUM(" & EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera & ") AS TotalJ  "
        S = S & "FROM " & Tables.EstatutoAlunoMedidasCorrectiva & " INNER JOIN "
        S = S & " " & Tables.MatrizCurricular & " ON " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = " & EstatutoAlunoMedidasCorrectiva.Fk_MatrizCurricularColumn.QualifiedName & " INNER JOIN "
        S = S & " " & Tables.Disciplina & " ON " & Disciplina.Pk_DisciplinaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " "

        S = S & "WHERE (" & EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula & " = " & IdMatricula & ") AND " & UtilService.SQLIsBetween(EstatutoAlunoMedidasCorrectiva.Columns.Data, DataInicio.Date, DataFim.Date) & "  "
        ' Same aggregation over the corrective table, using the same enrolment and date range.
        S = S & "GROUP BY " & EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " & Disciplina.Columns.NomeExtenso & " "


        Dt = UtilServ.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, S)

        For Each row As DataRow In Dt.Tables(0).Rows
            FKMatrizCurricular = row.Try("Fk_MatrizCurricular", 0)
            TotalJ = row.Try("TotalJ", 0)
            TotalI = row.Try("TotalI", 0)

            ' These rows are tagged "MC" and follow all the "PR" rows.
            DtTemp.Rows.Add(IdMatricula, FKMatrizCurricular, row.Try("Fk_ComponenteFormacao", 0), row.Try("Fk_GrupoOpcaoDisciplinar", 0), row.Try(Of String)("NomeExtenso", ""), "MC", TotalI, TotalJ, TotalI + TotalJ)
        Next

        DtTemp.AcceptChanges()
        Return DtTemp
    End Function

#End Region

    '******************************Rotinas para meses para bloqueio das Medidas Corretivas e Provas de recuperação
    Public Function GetListaMesesMedidasProvaRecuperacao(ByVal IDEscola As Integer, ByVal AnoLetivo As Integer) _
        As List(Of DTOEstatutoAlunoMesBloqueado)

        ' Returns the stored month locks for a school and school year, in query order. When none
        ' are stored, it returns twelve unlocked months with key 0, months 9 to 12 followed by 1
        ' to 8. If only some months are stored, only those rows come back, with no defaults added.
        Dim DTemp As DataSet
        Dim StrMes As String
        Dim L As New List(Of DTOEstatutoAlunoMesBloqueado)

        DTemp = DB.Select() _
                .From(EstatutoAlunoMesesBloqueado.Schema) _
                .Where(EstatutoAlunoMesesBloqueado.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(EstatutoAlunoMesesBloqueado.Columns.AnoLetivo).IsEqualTo(AnoLetivo) _
                .ExecuteDataSet

        For Each row As DataRow In DTemp.Tables(0).Rows
            ' Month names come from UtilService.DaNomeMes with both flags False, the same call the
            ' default list uses.
            StrMes = UtilService.DaNomeMes(row.Try("Mes", 0), False, False)

                L.Add(New DTOEstatutoAlunoMesBloqueado(row.Try("PK_EstatutoAlunoMesesBloqueados", 0), _
                                                                       row.Try("Mes", 0), StrMes, _
                                                                       row.Try(Of Boolean)("Bloqueado", False)))
        Next

        ' Default items have key 0, so SaveListaMesesMedidasProvaRecuperacao treats each as new
        ' unless a row for that month already exists.
        If L.Count = 0 Then
            For i As Integer = 9 To 12
                Dim Strmest As String = UtilService.DaNomeMes(i, False, False)
                L.Add(New DTOEstatutoAlunoMesBloqueado(0, i, Strmest, False))
            Next
            For i As Integer = 1 To 8
                Dim Strmest As String = UtilService.DaNomeMes(i, False, False)
                L.Add(New DTOEstatutoAlunoMesBloqueado(0, i, Strmest, False))
            Next


        End If

        Return L

    End Function
    ''' <summary>
    ''' Key of the stored row for a school, year and month, or 0 when there is no row or the key is
    ''' null. If duplicate rows exist, the first row returned supplies the key.
    ''' </summary>
    Private Function GetPKMesesMedidasProvaRecuperacao(ByVal IDEscola As Integer, ByVal Anoletivo As Integer, ByVal Mes As Integer) As Integer
        Dim DTemp As DataSet

        DTemp = DB.Select(EstatutoAlunoMesesBloqueado.Columns.Pk_EstatutoAlunoMesesBloqueados) _
            .From(EstatutoAlunoMesesBloqueado.Schema) _
        .Where(EstatutoAlunoMesesBloqueado.Columns.Fk_Escola).IsEqualTo(IDEscola) _
        .And(EstatutoAlunoMesesBloqueado.Columns.AnoLetivo).IsEqualTo(Anoletivo) _
        .And(EstatutoAlunoMesesBloqueado.Columns.Mes).IsEqualTo(Mes) _
        .ExecuteDataSet

        If DTemp.Tables(0).Rows.Count = 0 Then Return 0
        If DTemp.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return 0
        Return DTemp.Tables(0).Rows(0).Item(0)
    End Function
    ''' <summary>
    ''' Returns False when no row exists for the month or Bloqueado is null, so months never saved
    ''' count as unlocked. Otherwise the stored value is returned through implicit conversion to
    ''' Boolean.
    ''' </summary>
    Public Function CheckMesBloqueadoMedidasProvas(ByVal IDEscola As Integer, ByVal AnoLetivo As Integer, ByVal Mes As Integer) As Boolean

        Dim DTemp As DataSet
        DTemp = DB.Select(EstatutoAlunoMesesBloqueado.Columns.Bloqueado) _
            .From(EstatutoAlunoMesesBloqueado.Schema) _
        .Where(EstatutoAlunoMesesBloqueado.Columns.Fk_Escola).IsEqualTo(IDEscola) _
        .And(EstatutoAlunoMesesBloqueado.Columns.AnoLetivo).IsEqualTo(AnoLetivo) _
        .And(EstatutoAlunoMesesBloqueado.Columns.Mes).IsEqualTo(Mes) _
        .ExecuteDataSet

        If DTemp.Tables(0).Rows.Count = 0 Then Return False
        If DTemp.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return False
        Return DTemp.Tables(0).Rows(0).Item(0)
    End Function
    Public Sub SaveListaMesesMedidasProvaRecuperacao(ByVal IDEscola As Integer, ByVal AnoLetivo As Integer, _
                                                     ByVal L As List(Of DTOEstatutoAlunoMesBloqueado), _
                                                     ByVal UtilizadorLOG As String)

        ' The school and year fields of every record are set from the parameters, not from the
        ' DTOs.
        For Each dto As DTOEstatutoAlunoMesBloqueado In L

            ' Saves when the DTO has a key (update) or when no row exists yet for that month
            ' (insert). Example: a DTO with key 0 for month 9, when month 9 already has a row, is
            ' skipped and its Bloqueado value is not written; with key 0 and no row, a new row is
            ' inserted.
            If dto._PKEstatutoAlunoMesBloqueado <> 0 OrElse GetPKMesesMedidasProvaRecuperacao(IDEscola, AnoLetivo, dto._Mes) = 0 Then
                ' Built from the DTO key, so key 0 starts a new record and a non-zero key refers
                ' to the existing one.
                Dim EAMesBloq As New EstatutoAlunoMesesBloqueado(dto._PKEstatutoAlunoMesBloqueado)
                EAMesBloq.Fk_Escola = IDEscola
                EAMesBloq.AnoLetivo = AnoLetivo
                EAMesBloq.Mes = dto._Mes
                EAMesBloq.Bloqueado = dto._MesBloqueado
                EAMesBloq.Save(UtilizadorLOG)
            End If
        Next

    End Sub

End Class

End Namespace
