' Maintenance helpers for school records that find inconsistent data and then correct or remove
' it. They fill zero module grades from the best grade in the same group and zero out chosen
' module grades. They also find PAP project enrolments with no supervisor or with duplicates, and
' delete them, first moving any PAP summaries to a surviving twin. Other helpers list corrective
' and recovery measures whose curricular matrix is 0 and attach a matrix to them. The rest list
' enrolment dates for a school year and rewrite one date to another. Queries go through the
' class's shared connection cnn and the SubSonic DB builder. Each Get method returns the primary
' keys or rows that its Delete or Update counterpart later acts on.
Imports System.Data.SqlClient
Imports SubSonic
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions

Namespace DAL
Partial Public Class AuxiliosService

    ''' <summary>
    ''' Only rows of DS.Tables(0) that match both the offer-turn and the distribution are
    ''' considered. When at least one of them has a non-zero grade, every zero-grade row gets the
    ''' highest grade and its date, both in the database and in memory; otherwise nothing changes.
    ''' Example: grades 0, 12 and 14 leave the 0 row at 14.
    ''' </summary>
    Private Sub ColocaNotasNosRegistos(ByVal DS As DataSet, ByVal IDOfertaTurno As Integer, ByVal IDDistribuicao As Integer)
        'neste caso, NÂO apagamos as Notas, porque é só para colocar  as Notas que estão nas MatriculaMOdulos
        Dim DT As DataTable = DS.Tables(0)
        Dim Nota As Double
        Dim MLinhaDR As DataRow
        Dim ID As Integer
        Dim strSQL As String
        ' This guard keeps the zero rows untouched when every grade in the group is 0, so there is
        ' no source grade to copy.
        If DT.Select("FK_OfertaTurno = " & IDOfertaTurno & " AND FK_DistribuicaoModulo = " & IDDistribuicao & " AND Nota <> 0").Length >= 1 Then
            'se há alguma nota com valor != 0, então porter alguma responsabilidade, e a Nota será a maior
            Nota = 0
            Dim DataNota As String = ""
            ' Because the rows are sorted by descending grade and the loop exits after the first
            ' row, Nota and DataNota come from the single highest grade.
            For Each MLinhaDR In DT.Select("FK_OfertaTurno = " & IDOfertaTurno & " AND FK_DistribuicaoModulo = " & IDDistribuicao & " AND Nota <> 0", "Nota Desc")
                Nota = MLinhaDR("Nota")
                DataNota = MLinhaDR("DataNota")
                Exit For
            Next
            'Modifica as Notas = 0
            For Each MLinhaDR In DT.Select("FK_OfertaTurno = " & IDOfertaTurno & " AND FK_DistribuicaoModulo = " & IDDistribuicao & " AND Nota = 0")
                ID = MLinhaDR("PK_LinhaMatriculaModulo")
                ' Nota is turned into text with the current culture, so a comma decimal such as
                ' 13,5 is rewritten as 13.5 for SQL. DataNota is parsed with CONVERT style 105,
                ' which expects day-month-year.
                strSQL = "UPDATE M_LinhaMatriculaModulo SET Nota = " & Replace(Nota, ",", ".") & ", DataNota = CONVERT(DATETIME,'" & DataNota & "',105) WHERE (PK_LinhaMatriculaModulo = " & ID & ")"
                UtilService.ExecuteSQL(cnn, strSQL)
                MLinhaDR("Nota") = Nota
                ' The row now matches the database, so AcceptChanges marks it unchanged and a
                ' later adapter update from this DataSet will not write it again.
                MLinhaDR.AcceptChanges()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the primary keys of PAP enrolments whose supervisor foreign key is NULL, passed
    ''' through the Distinct helper into a list.
    ''' </summary>
    Function GetProjetosPAPSemProfessor() As List(Of Integer)
        Dim DS As DataSet
        DS = DB.Select(MatriculaAlunoPAP.Columns.Pk_MatriculaAlunoPAP).From(MatriculaAlunoPAP.Schema).Where(MatriculaAlunoPAP.Columns.Fk_ProfessorOrientador).IsNull.ExecuteDataSet

        Return Data.DataTables.Distinct(DS.Tables(0), "Pk_MatriculaAlunoPAP").ToList
    End Function

    ''' <summary>
    ''' Issues one DELETE per key found by GetProjetosPAPSemProfessor; if that list is empty, no
    ''' statement runs.
    ''' </summary>
    Sub DeleteProjetosPAPSemProfessor()
        Dim SQL As String = ""
        Dim LPKS As List(Of Integer) = GetProjetosPAPSemProfessor()
        For i = 0 To LPKS.Count - 1
            SQL = "DELETE FROM M_MatriculaAlunoPAP WHERE (Pk_MatriculaAlunoPAP = " & LPKS(i) & ") "
            UtilService.ExecuteSQL(cnn, SQL)
        Next
    End Sub
    ''' <summary>
    ''' Builds one DTO per PAP enrolment row that shares class, supervisor, student and project text
    ''' with at least one other row. The report can then show each copy with its summary count and
    ''' dates before the caller picks the keys for DeleteProjetosPAPDuplicados.
    ''' </summary>
    Function GetProjetosPAPDuplicados() As List(Of DTOAlunosPAP)
        Dim DTOList As New List(Of DTOAlunosPAP)
        Dim DS As DataSet

        Dim u As New UtilService
        Dim hs As New HabilitacaoService
        Dim SQL As String = "SELECT FK_Aluno, FK_Turma, FK_ProfessorOrientador, Projecto "
        SQL &= "FROM M_MatriculaAlunoPAP "
        SQL &= "GROUP BY FK_Turma, FK_ProfessorOrientador, FK_Aluno, Projecto "
        ' COUNT of a column skips NULLs, so a group where any of the four columns is NULL counts 0
        ' for it and is never reported as duplicated.
        SQL &= "HAVING (COUNT(FK_Turma) > 1) AND (COUNT(FK_ProfessorOrientador) > 1) AND (COUNT(FK_Aluno) > 1) AND (COUNT(Projecto) > 1)"
        DS = u.GetDataSet(cnn, SQL)
        Dim DSA As DataSet
        Dim PKMatriculaAlunoPAP As Integer
        Dim FKAluno As Integer
        Dim FKProfessorOrientador As Integer
        Dim FKTurma As Integer
        Dim ProjetoPAP As String

        For Each DR As DataRow In DS.Tables(0).Rows
            FKAluno = DR.Try("FK_Aluno", 0)
            FKTurma = DR.Try("FK_Turma", 0)
            FKProfessorOrientador = DR.Try("FK_ProfessorOrientador", 0)
            ProjetoPAP = DR.Try(Of String)("Projecto", "")
            ' The grouped query returns only the shared values, so each group is queried again to
            ' get every individual row and its primary key.
            DSA = DB.Select().From(MatriculaAlunoPAP.Schema).Where(MatriculaAlunoPAP.Columns.Fk_Turma).IsEqualTo(FKTurma).And(MatriculaAlunoPAP.Columns.Fk_ProfessorOrientador).IsEqualTo(FKProfessorOrientador).And(MatriculaAlunoPAP.Columns.Fk_Aluno).IsEqualTo(FKAluno).And(MatriculaAlunoPAP.Columns.Projecto).IsEqualTo(ProjetoPAP).ExecuteDataSet
            For Each DRA As DataRow In DSA.Tables(0).Rows

                PKMatriculaAlunoPAP = DRA.Try("PK_MatriculaAlunoPAP", 0)
                Dim Aluno As New IdentAluno(FKAluno)
                Dim PO As New Professor(FKProfessorOrientador)
                ' A missing CreatedOn falls back to 1900-01-01, which then appears as the start
                ' date.
                Dim dataInicio As String = DRA.Try("CreatedOn", New Date(1900, 1, 1)).ToShortDateString
                Dim dataTermino As String = ""
                Dim DT As Date = DRA.Try("DataNota", New Date(1900, 1, 1)).Date
                ' 1900-01-01 is the fallback for a missing DataNota, so only a real date fills
                ' dataTermino; otherwise it stays empty.
                If DT <> New Date(1900, 1, 1).Date Then
                    dataTermino = DT.ToShortDateString
                End If
                ' The grade is looked up per student and class, so every row of one group carries
                ' the same value.
                Dim Nota As Double = hs.DaNotaPAPAlunoTurma(FKAluno, FKTurma)
                ' Counts the summaries of type PAP linked to this enrolment through
                ' Fk_MatriculaAlunoFCT, the same link DeleteProjetosPAPDuplicados uses when it
                ' moves them.
                Dim DSSumario As DataSet = DB.Select(SumarioOrientadorAluno.Columns.Pk_SumarioOrientadorAluno).From(SumarioOrientadorAluno.Schema).Where(SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT).IsEqualTo(PKMatriculaAlunoPAP).And(SumarioOrientadorAluno.Columns.TipoSumario).IsEqualTo("PAP").ExecuteDataSet
                Dim Rows As Integer = DSSumario.Tables(0).Rows.Count
                DTOList.Add(New DTOAlunosPAP(PKMatriculaAlunoPAP, Aluno.NumeroProcesso, Rows, FKAluno, Aluno.Nome, ProjetoPAP, FKProfessorOrientador, PO.Nome, dataInicio, Nota, dataTermino))
            Next
        Next

        Return DTOList
    End Function

    ''' <summary>
    ''' For each key, the linked PAP summaries are first repointed to a remaining twin enrolment,
    ''' and then the enrolment is removed through EmpresaService with the caller's IP and user. One
    ''' log entry listing all keys is written at the end.
    ''' </summary>
    Sub DeleteProjetosPAPDuplicados(ByVal LPKs As List(Of Integer), ByVal EnderecoIP As String, ByVal UtilizadorIP As String)
        Dim eServ As New EmpresaService
        Dim DS As DataSet
        Dim FKA As Integer
        Dim FKT As Integer
        Dim FKPO As Integer
        Dim PL As Integer
        Dim SQLSUM As String()
        Dim rDR As DataRow

        Dim LogServ As LogService
        For i = 0 To LPKs.Count - 1
            SQLSUM = {SumarioOrientadorAluno.Columns.Pk_SumarioOrientadorAluno}
            DS = DB.Select(SQLSUM).From(SumarioOrientadorAluno.Schema).Where(SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT).IsEqualTo(LPKs(i)).And(SumarioOrientadorAluno.Columns.TipoSumario).IsEqualTo("PAP").ExecuteDataSet
            ' With no summaries there is nothing to move, so the GoTo jumps straight to the
            ' deletion.
            If DS.Tables(0).Rows.Count = 0 Then GoTo ElimiraRegisto
            Dim mapTemp As New MatriculaAlunoPAP(LPKs(i))
            FKA = mapTemp.Fk_Aluno
            FKT = mapTemp.Fk_Turma
            FKPO = mapTemp.Fk_ProfessorOrientador
            ' The summaries go to the first other enrolment found with the same class, supervisor,
            ' student and project.
            PL = DB.Select({MatriculaAlunoPAP.Columns.Pk_MatriculaAlunoPAP}) _
              .From(MatriculaAlunoPAP.Schema) _
              .Where(MatriculaAlunoPAP.Columns.Fk_Turma).IsEqualTo(FKT) _
              .And(MatriculaAlunoPAP.Columns.Fk_ProfessorOrientador).IsEqualTo(FKPO) _
              .And(MatriculaAlunoPAP.Columns.Fk_Aluno).IsEqualTo(FKA) _
              .And(MatriculaAlunoPAP.Columns.Projecto).IsEqualTo(mapTemp.Projecto) _
              .And(MatriculaAlunoPAP.Columns.Pk_MatriculaAlunoPAP).IsNotEqualTo(LPKs(i)) _
              .ExecuteDataSet.Tables(0).FirstCell(Of Integer)(0)
            ' PL is an Integer used as a condition, so any non-zero key counts as found. When the
            ' lookup yields 0, the summaries stay where they are and the enrolment is still
            ' deleted below.
            If PL Then
                For Each rDR In DS.Tables(0).Rows
                    Dim sumTemp As New SumarioOrientadorAluno(rDR.Try("Pk_SumarioOrientadorAluno", 0))
                    ' IsNew means no summary with that key could be loaded, so the row is skipped.
                    If sumTemp.IsNew Then Continue For
                    sumTemp.Fk_MatriculaAlunoFCT = PL
                    sumTemp.Save("AUXILIO PROJETOS DUPLICADOS")
                Next
            End If
ElimiraRegisto:
            eServ.ApagaMatriculaPAP(LPKs(i), EnderecoIP, UtilizadorIP)
        Next
        LogServ = New LogService
        ' The log runs once after the loop, and ToCsv puts every requested key in one message,
        ' including keys whose enrolment had no summaries.
        LogServ.SaveLog("AUXILIO PROJETOS PAP DUPLICADOS", EnderecoIP, "Apagou PKs:" & LPKs.ToCsv & "", "", Nothing, UtilizadorIP)
    End Sub

    ''' <summary>
    ''' Each listed module line gets grade 0 and no grade date; keys that load no record are skipped
    ''' by the GoTo.
    ''' </summary>
    Sub DeleteNotasModuloAluno(LPKSLinhaMatriculaModulo As List(Of Integer), NomeUtilizador As String)
        For i = 0 To LPKSLinhaMatriculaModulo.Count - 1
            Dim LMM As New LinhaMatriculaModulo(LPKSLinhaMatriculaModulo(i))
            If LMM.IsNew Then GoTo SalteAlinha
            LMM.Nota = 0
            LMM.DataNotaHasValue = False
            ' The audit label is cut to 50 characters. The suffix is 29 characters long, so a user
            ' name longer than 21 characters loses the end of the suffix.
            LMM.Save(Mid(NomeUtilizador & "- AUXILIO APAGA NOTAS MÓDULOS", 1, 50))
SalteAlinha:
        Next
    End Sub

    ''' <summary>
    ''' Returns one DTO per module line of the student's enrolment, filtered by discipline, class
    ''' and training component and ordered by module number. Fields not read from the query are
    ''' passed as 0, False or an empty string.
    ''' </summary>
    Function GetListaModulosAluno(ByVal IDMatricula As Integer, ByVal IDDisciplina As Integer, ByVal IDTurma As Integer, ByVal IDCompFormT As Integer) As List(Of DTOMatriculaDeAlunoEmModulo)
        Dim DTOLista As New List(Of DTOMatriculaDeAlunoEmModulo)
        Dim DS As DataSet
        Dim Codigo As String
        Dim Designacao As String
        Dim PK_LinhaMatriculaModulo As Integer
        Dim Nota As Double
        Dim DataNota As String
        Dim LMMDR As DataRow
        Dim SQL As String
        Dim u As New UtilService

        SQL = "SELECT C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao, M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo, M_LinhaMatriculaModulo.Nota, M_LinhaMatriculaModulo.DataNota "
        SQL &= "FROM M_LinhaMatricula INNER JOIN "
        SQL &= "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
        ' The nested joins place their ON clauses further down: C_ModuloCurricular and
        ' C_DistribuicaoCurricular are bound to M_OfertaCurricular and M_OfertaTurno by the ON
        ' lines that follow.
        SQL &= "C_ModuloCurricular INNER JOIN "
        SQL &= "M_DistribuicaoModulo ON C_ModuloCurricular.PK_ModuloCurricular = M_DistribuicaoModulo.FK_ModuloCurricular INNER JOIN "
        SQL &= "C_DistribuicaoCurricular INNER JOIN "
        SQL &= "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN "
        SQL &= "M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular ON "
        SQL &= "M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular ON "
        SQL &= "M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        SQL &= "M_LinhaMatriculaModulo ON M_LinhaMatricula.PK_LinhaMatricula = M_LinhaMatriculaModulo.FK_LinhaMatricula AND "
        SQL &= "M_DistribuicaoModulo.PK_DistribuicaoModulo = M_LinhaMatriculaModulo.FK_DistribuicaoModulo "

        SQL &= "WHERE (M_LinhaMatricula.FK_Matricula = " & IDMatricula & ") AND (C_MatrizCurricular.FK_Disciplina = " & IDDisciplina & ") AND (M_OfertaCurricular.FK_Turma = " & IDTurma & ") AND (C_MatrizCurricular.FK_ComponenteFormacao = " & IDCompFormT & ") "
        SQL &= "ORDER BY C_ModuloCurricular.Numero"

        DS = u.GetDataSet(cnn, SQL)

        For Each LMMDR In DS.Tables(0).Rows
            PK_LinhaMatriculaModulo = u.TryGetValue(Of Integer)(LMMDR("PK_LinhaMatriculaModulo"), 0)
            Codigo = u.TryGetValue(Of String)(LMMDR("Codigo"), "")
            Designacao = u.TryGetValue(Of String)(LMMDR("Designacao"), "")
            ' A NULL grade or date becomes 0 or an empty string rather than failing the
            ' conversion.
            Nota = u.TryGetValue(Of Double)(LMMDR("Nota"), 0)
            DataNota = u.TryGetValue(Of String)(LMMDR("DataNota"), "")

            DTOLista.Add(New DTOMatriculaDeAlunoEmModulo(PK_LinhaMatriculaModulo, Codigo, Nota, DataNota, 0, False, False, Designacao, 0, 0, ""))
        Next
        Return DTOLista
    End Function

    ''' <summary>
    ''' Lists the enrolment's corrective measures whose Fk_MatrizCurricular is 0, oldest first,
    ''' tagged MC, so a caller can pick a matrix for each one and send the choices to
    ''' UpdateMatrizMedidasCorretivas.
    ''' </summary>
    Function GetMedidasCorretivasFKMatrizZero(ByVal IDMatricula As Integer) As List(Of DTOMedidasCorretivasRecuperacao)
        Dim DTOList As New List(Of DTOMedidasCorretivasRecuperacao)
        Dim DS As New DataSet
        Dim u As New UtilService
        Dim ts As New TurmaService
        Dim Avaliacao As String
        Dim CreatedOn As String
        Dim FaltasInjustificadasMC As Integer
        Dim FaltasJustificadasMC As Integer
        Dim Modalidade As String

        For Each DR As DataRow In DB.Select(EstatutoAlunoMedidasCorrectiva.Columns.Pk_EstatutoAlunoMedidasCorrectivas, _
                                             EstatutoAlunoMedidasCorrectiva.Columns.Data, _
                                             EstatutoAlunoMedidasCorrectiva.Columns.Modalidade, _
                                             EstatutoAlunoMedidasCorrectiva.Columns.Avaliacao, _
                                             EstatutoAlunoMedidasCorrectiva.Columns.FaltasJustificadasRecupera, _
                                             EstatutoAlunoMedidasCorrectiva.Columns.FaltasInJustificadasRecupera).From(EstatutoAlunoMedidasCorrectiva.Schema) _
                                                                                                                 .Where(EstatutoAlunoMedidasCorrectiva.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                                                                                                                 .And(EstatutoAlunoMedidasCorrectiva.Columns.Fk_MatrizCurricular).IsEqualTo(0).OrderAsc(EstatutoAlunoMedidasCorrectiva.Columns.Data).ExecuteDataSet.Tables(0).Rows
            ' A missing date becomes the text for 1900-01-01, which CDateMinha parses back below
            ' so the DTO always gets a date string.
            CreatedOn = u.TryGetValue(Of String)(DR("Data"), New Date(1900, 1, 1).ToShortDateString)
            Modalidade = u.TryGetValue(Of String)(DR("Modalidade"), "")
            Avaliacao = u.TryGetValue(Of String)(DR("Avaliacao"), "")
            FaltasJustificadasMC = u.TryGetValue(Of Integer)(DR("FaltasJustificadasRecupera"), 0)
            FaltasInjustificadasMC = u.TryGetValue(Of Integer)(DR("FaltasInjustificadasRecupera"), 0)
            DTOList.Add(New DTOMedidasCorretivasRecuperacao(DR("Pk_EstatutoAlunoMedidasCorrectivas"), 0, 0, False, "MC", "", UtilService.CDateMinha(CreatedOn).ToShortDateString, 0, 0, "", Modalidade, Avaliacao, FaltasJustificadasMC, FaltasInjustificadasMC))
        Next
        Return DTOList
    End Function

    ''' <summary>
    ''' Same shape as GetMedidasCorretivasFKMatrizZero, but reads recovery tests and tags them MR;
    ''' UpdateMatrizMedidasRecuperacao applies the choices.
    ''' </summary>
    Function GetMedidasRecuperacaoFKMatrizZero(ByVal IDMatricula As Integer) As List(Of DTOMedidasCorretivasRecuperacao)
        Dim DTOList As New List(Of DTOMedidasCorretivasRecuperacao)
        Dim DS As New DataSet
        Dim u As New UtilService
        Dim Avaliacao As String
        Dim CreatedOn As String
        Dim FaltasInJustificadasMC As Integer
        Dim FaltasJustificadasMC As Integer
        Dim Modalidade As String

        For Each DR As DataRow In DB.Select(EstatutoAlunoProvasRecuperacao.Columns.Pk_EstatutoAlunoProvasRecuperacao, _
                                            EstatutoAlunoProvasRecuperacao.Columns.Data, _
                                            EstatutoAlunoProvasRecuperacao.Columns.Modalidade, _
                                            EstatutoAlunoProvasRecuperacao.Columns.Avaliacao, _
                                            EstatutoAlunoProvasRecuperacao.Columns.FaltasJustificadasRecupera, _
                                            EstatutoAlunoProvasRecuperacao.Columns.FaltasInJustificadasRecupera).From(EstatutoAlunoProvasRecuperacao.Schema) _
                                                                                                                .Where(EstatutoAlunoProvasRecuperacao.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                                                                                                                .And(EstatutoAlunoProvasRecuperacao.Columns.Fk_MatrizCurricular).IsEqualTo(0).OrderAsc(EstatutoAlunoProvasRecuperacao.Columns.Data).ExecuteDataSet.Tables(0).Rows
            CreatedOn = u.TryGetValue(Of String)(DR("Data"), New Date(1900, 1, 1).ToShortDateString)
            Modalidade = u.TryGetValue(Of String)(DR("Modalidade"), "")
            Avaliacao = u.TryGetValue(Of String)(DR("Avaliacao"), "")
            FaltasJustificadasMC = u.TryGetValue(Of Integer)(DR("FaltasJustificadasRecupera"), 0)
            FaltasInJustificadasMC = u.TryGetValue(Of Integer)(DR("FaltasInJustificadasRecupera"), 0)

            DTOList.Add(New DTOMedidasCorretivasRecuperacao(DR("Pk_EstatutoAlunoProvasRecuperacao"), 0, 0, False, "MR", "", UtilService.CDateMinha(CreatedOn).ToShortDateString, 0, 0, "", Modalidade, Avaliacao, FaltasJustificadasMC, FaltasInJustificadasMC))
        Next
        Return DTOList
    End Function
    ''' <summary>
    ''' Keys are corrective-measure primary keys and values are the matrix keys to assign. A value
    ''' of 0 converts to False, so that record is left unchanged.
    ''' </summary>
    Sub UpdateMatrizMedidasCorretivas(ByVal LPksMedidas As Dictionary(Of Integer, Integer), ByVal Utilizador As String)
        Dim MC As EstatutoAlunoMedidasCorrectiva
        For Each KEY As Integer In LPksMedidas.Keys
            MC = New EstatutoAlunoMedidasCorrectiva(KEY)
            ' Exit Sub ends the whole loop at the first key that loads no record, so any keys
            ' after it are not processed.
            If MC.IsNew Then Exit Sub
            If LPksMedidas(KEY) Then
                MC.Fk_MatrizCurricular = LPksMedidas(KEY)
                MC.Save(Mid("AUXILIO MATRIZ ZERO - " & Utilizador, 1, 50))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Keys are recovery-test primary keys and values are matrix keys. A value of 0 leaves the
    ''' record unchanged, and the first key that loads no record stops the remaining updates.
    ''' </summary>
    Sub UpdateMatrizMedidasRecuperacao(ByVal LPksRecup As Dictionary(Of Integer, Integer), ByVal Utilizador As String)
        Dim MR As EstatutoAlunoProvasRecuperacao
        For Each KEY As Integer In LPksRecup.Keys
            MR = New EstatutoAlunoProvasRecuperacao(KEY)
            If MR.IsNew Then Exit Sub
            If LPksRecup(KEY) Then
                MR.Fk_MatrizCurricular = LPksRecup(KEY)
                MR.Save(Mid("AUXILIO MATRIZ ZERO - " & Utilizador, 1, 50))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the distinct enrolment dates, oldest first, for enrolments linked through offer-turn
    ''' and curricular offer to classes in the given school year. These are the dates
    ''' UpdateDatasMatricula can match.
    ''' </summary>
    Function GetDatasMatricula(ByVal AnoLetivo As Integer) As List(Of String)
        Dim DTOList As New List(Of String)
        Dim DS As DataSet
        Dim Data As Date
        Dim u As New UtilService
        For Each DR As DataRow In DB.Select("DISTINCT " & Matricula.Columns.DataMatricula) _
            .From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLetivo).OrderAsc(Matricula.Columns.DataMatricula).ExecuteDataSet.Tables(0).Rows
            ' The value is formatted as a short date and assigned back to a Date, which drops the
            ' time of day. Two stored values on the same day with different times therefore appear
            ' as the same string twice.
            Data = u.TryGetValue(Of Date)(UtilService.CDateMinha(DR("DataMatricula")), New Date(1900, 1, 1)).ToShortDateString
            DTOList.Add(Data)
        Next
        Return DTOList
    End Function
    ''' <summary>
    ''' Moves every enrolment in the school year dated DataDe to DataPara and stamps ModifiedOn with
    ''' today and ModifiedBy with the user.
    ''' </summary>
    Sub UpdateDatasMatricula(ByVal AnoLectivo As Integer, ByVal DataDe As Date, ByVal DataPara As Date, ByVal LogUtilizador As String)
        Dim SQL As String
        Dim u As New UtilService
        ' Appending an empty string turns a Nothing user into an empty string. The name is cut to
        ' 50 characters and its single quotes are doubled so it fits inside the SQL literal.
        SQL = "UPDATE M_Matricula set M_Matricula.DataMatricula = '" & UtilService.ToYYYYMMDD(DataPara) & "', M_Matricula.ModifiedOn = '" & UtilService.ToYYYYMMDD(Date.Now.Date) & "', M_Matricula.ModifiedBy = '" & Replace(Mid(LogUtilizador & "", 1, 50), "'", "''") & "' "
        SQL &= "FROM M_OfertaTurno INNER JOIN "
        SQL &= "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        SQL &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        SQL &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        SQL &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "

        ' The WHERE compares against a date with no time, so only enrolments stored at exactly
        ' midnight on DataDe are changed.
        SQL &= "WHERE (M_Turma.AnoLectivo = " & AnoLectivo & ") AND (DataMatricula = '" & UtilService.ToYYYYMMDD(DataDe) & "')  "
        UtilService.ExecuteSQL(cnn, SQL)
    End Sub


End Class
End Namespace
