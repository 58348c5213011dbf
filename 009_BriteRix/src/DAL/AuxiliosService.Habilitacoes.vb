' Helper routines find and repair inconsistent enrolment data: students with qualification records
' whose discipline lines still lack a final grade, qualification records whose stored access
' average differs from a recalculation, curricular offers whose order differs from the curricular
' matrix, and classes missing from a course offer in a later school year. Each finder builds raw
' SQL, runs it through UtilService.GetDataSet on cnn, and turns the rows into DTOs or a DataTable.
' The update routines take the keys those lists expose and write the corrections, logging them
' through LogService. Student names and process numbers come from the cnnIdent connection or from
' IdentAluno records.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Text

Imports System.Linq
Imports System.Data.Sql
Imports System.Collections.Generic
Imports SubSonic
Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class AuxiliosService

    ''' <summary>
    ''' Returns one DTO per enrolment that has a qualification record and at least one active, still
    ''' ungraded discipline line, with the student's name and process number looked up afterwards in
    ''' a second query; returns an empty list when no enrolment qualifies.
    ''' </summary>
    Public Function GetAlunosComHabilitacoesSemNotasFinais() As List(Of DTODisciplinasHabilitacoes)

        Dim DS, DS2 As DataSet
        Dim alunos As New List(Of DTODisciplinasHabilitacoes)
        Dim lista As List(Of Integer)

        Dim util As New UtilService
        Dim sql As String = ""
        '------------------------------------------------------
        '---------ALUNOS COM HABILITACOES INSERIDAS E COM DISCIPLINAS SEM NOTAS-------------- 
        '------------------------------------------------------
        sql = "SELECT M_Matricula.FK_Aluno, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, MAX(M_LinhaMatricula.ModifiedOn) AS DataModificacao, M_Matricula.PK_Matricula "
        sql &= "FROM M_LinhaMatricula INNER JOIN "
        sql &= "M_Habilitacao ON M_LinhaMatricula.FK_Matricula = M_Habilitacao.FK_Matricula INNER JOIN "
        sql &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula AND M_Habilitacao.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        sql &= "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
        sql &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        sql &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
        sql &= "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN "
        sql &= "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular "
        ' Keeps only lines with situation 1 and a final grade of 0, whose qualification has
        ' non-zero MediaCurso and MCD, on offers with non-zero hours, and excludes discipline 323.
        sql &= "WHERE (M_LinhaMatricula.FK_SituacaoMatricula = 1) AND (M_LinhaMatricula.ClassificacaoFinal = 0) AND (M_Habilitacao.MediaCurso <> 0) AND (M_Habilitacao.MCD <> 0) AND "
        sql &= "(M_OfertaCurricular.CargaHoraria <> 0) AND (C_MatrizCurricular.FK_Disciplina <> 323) "
        ' Grouping per student, class and enrolment collapses the many discipline lines into one
        ' row, and MAX(ModifiedOn) keeps the latest change among them.
        sql &= "GROUP BY M_Matricula.FK_Aluno, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, M_Matricula.PK_Matricula "
        sql &= "ORDER BY AnoLectivo, FK_Ano "
        DS = util.GetDataSet(cnn, sql)

        ' Returning early also avoids building an IN clause from an empty key list in the next
        ' query.
        If DS.Tables(0).Rows.Count = 0 Then Return alunos

        ' A student can appear in several rows (one per enrolment or class), so the keys are
        ' deduplicated before building the IN list.
        lista = DS.Tables(0).Distinct("FK_Aluno")

        sql = "SELECT PK_IdentAluno, NOME, NumeroProcesso FROM I_IdentAluno WHERE (PK_IdentAluno IN " & UtilService.BuildIN(lista, "") & ")"
        ' Identity data is read over cnnIdent, so it cannot be joined into the first query and is
        ' matched row by row in memory below.
        DS2 = util.GetDataSet(cnnIdent, sql)

        For Each DR As DataRow In DS.Tables(0).Rows
            Dim Processo As Integer = 0
            Dim Nome As String = ""

            Dim PK_Aluno As Integer = DR.Try("FK_Aluno", 0)
            Dim Fk_Ano As Integer = DR.Try("FK_Ano", 0)
            Dim AnoLectivo As Integer = DR.Try("AnoLectivo", 0)
            Dim PK_Matricula As Integer = DR.Try("PK_Matricula", 0)
            Dim Designacao As String = DR.Try(Of String)("Designacao", "")
            ' A null modification date falls back to a fixed early date, so the string is never
            ' empty.
            Dim ModificadoEm As String = DR.Try(Of DateTime)("DataModificacao", New DateTime(1900, 1, 1)).ToShortDateString
            ' When no identity row matches, Processo stays 0 and Nome stays empty rather than
            ' failing.
            Dim rowIdentAluno As DataRow() = DS2.Tables(0).Select("PK_IdentAluno = " & PK_Aluno & "")
            If rowIdentAluno.Count > 0 Then
                Processo = rowIdentAluno(0).Try("NumeroProcesso", 0)
                Nome = rowIdentAluno(0).Try(Of String)("Nome", "")
            End If

            Dim AnoSignificado As String = ""
            ' Only year keys 14, 15 and 16 get a label; for example FK_Ano 15 with Designacao "B"
            ' gives "2(11) B", and any other key leaves the label empty.
            Select Case Fk_Ano
                Case 14
                    AnoSignificado = "1(10) " & Designacao
                Case 15
                    AnoSignificado = "2(11) " & Designacao
                Case 16
                    AnoSignificado = "3(12) " & Designacao
            End Select

            ' The four numeric zeros and the trailing empty string fill DTO fields this listing
            ' does not use.
            alunos.Add(New DTODisciplinasHabilitacoes(PK_Matricula, Nome, Processo, PK_Aluno, AnoSignificado, AnoLectivo, ModificadoEm, 0, 0, 0, 0, ""))
        Next

        Return alunos

    End Function

    ''' <summary>
    ''' For each student among the given enrolments, computes final grades for ungraded discipline
    ''' lines and saves the non-zero ones. OrdemNaturalModulos is passed unchanged to the grade
    ''' calculation.
    ''' </summary>
    Public Sub UpdateNotasFinaisDisciplinasHabilitacoes(ListaPKMatriculas As List(Of Integer), OrdemNaturalModulos As Boolean _
                                                   , EnderecoIP As String, LogUtilizador As String)
        Dim DS As DataSet
        Dim sql As String = ""
        Dim util As New UtilService
        Dim TurmaService As New TurmaService
        Dim HabService As New HabilitacaoService
        Dim LogService As New LogService
        Dim CachedRecordes As New Generic.Dictionary(Of Integer, List(Of Integer))
        '------------------------------------------------------
        '---------NOTAS FINAIS HABILITACOES-------------- 
        '------------------------------------------------------
        sql = "SELECT M_Matricula.FK_Aluno, MAX(M_OfertaCurricular.FK_Turma) AS FK_Turma "
        sql &= "FROM M_LinhaMatricula INNER JOIN "
        sql &= "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
        sql &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        sql &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula "
        sql &= "WHERE (M_LinhaMatricula.FK_Matricula IN " & UtilService.BuildIN(ListaPKMatriculas, "") & ") AND (M_LinhaMatricula.ClassificacaoFinal = 0) "
        sql &= "GROUP BY M_Matricula.FK_Aluno "
        DS = util.GetDataSet(cnn, sql)
        For Each DR As DataRow In DS.Tables(0).Rows
            Dim lTurmas As New List(Of Integer)
            Dim PKAluno As Integer = DR.Try("FK_Aluno", 0)
            Dim PKTurma As Integer = DR.Try("FK_Turma", 0)

            ' DaLista3TurmasCurso runs once per class key, and students sharing a class reuse the
            ' cached list.
            If Not CachedRecordes.ContainsKey(PKTurma) Then
                CachedRecordes.Add(PKTurma, TurmaService.DaLista3TurmasCurso(PKTurma, 1))
            End If

            lTurmas = CachedRecordes(PKTurma)

            ' Disciplines are re-read per student and re-filtered below, because a grade may
            ' differ from the snapshot the query saw.
            Dim Disciplinas As List(Of DTODisciplinasHabilitacoes) = HabService.DaListaDisciplinasHabilitacoes(PKTurma, PKAluno, 1)
            For Each Disc As DTODisciplinasHabilitacoes In Disciplinas
                ' Discipline 323 is skipped here too, matching the exclusion in
                ' GetAlunosComHabilitacoesSemNotasFinais.
                If Disc.Pk_Disciplina = 323 Then Continue For
                If Disc.ClassificacaoFinal <> 0 Then Continue For

                'Calcula Nota Final Disciplina
                Dim Nota As Double = HabService.CalculaNotaFinalDisciplina(lTurmas, Disc.PK_LinhaMatricula, Disc.Pk_OfertaCurricular, PKAluno, Disc.Pk_Disciplina, OrdemNaturalModulos)
                ' A calculated 0 is treated as "no grade yet" and leaves the line untouched, so it
                ' will still appear as ungraded on the next run.
                If Nota = 0 Then Continue For
                ' The log is written before the save, so a line that no longer exists still
                ' produces a log entry even though nothing is stored.
                LogService.SaveLog("AUXILIO COLOCA NOTAS FINAIS HABILITACOES", EnderecoIP, "Colocou Nota:" & Nota & " na LinhaMatricula:" & Disc.PK_LinhaMatricula & " na Disciplina:" & Disc.NomeExtenso & " no PKAluno:" & PKAluno & "", "", Nothing, LogUtilizador)
                Dim LM As New LinhaMatricula(Disc.PK_LinhaMatricula)
                ' Loading by key yields a new object when the row is missing; saving it would
                ' insert a record, hence the check.
                If Not LM.IsNew Then
                    LM.ClassificacaoFinal = Nota
                    LM.Save("AUXILIO COLOCA NOTAS FINAIS HABILITACOES")
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lists students whose stored higher-education access average differs from the value
    ''' recalculated from MCD, FCT and PAP, with the process number, the name and both averages as
    ''' integers.
    ''' </summary>
    Public Function GetAlunosMediaAcessoErrada() As DataTable
        Dim DS As DataSet
        Dim sql As String = ""
        Dim util As New UtilService
        Dim HabService As New HabilitacaoService
        Dim Ret As New DataTable
        Ret.Columns.Add("Processo", GetType(Integer))
        Ret.Columns.Add("Nome", GetType(String))
        Ret.Columns.Add("Media_Atual", GetType(Integer))
        Ret.Columns.Add("Media_Recalculada", GetType(Integer))
        ' Accepting changes after defining columns and after each added row leaves the table with
        ' no pending row states for callers that inspect them.
        Ret.AcceptChanges()

        sql = "SELECT  M_Habilitacao.PK_Habilitacao, M_Habilitacao.FK_Matricula, M_Habilitacao.PAP, M_Habilitacao.FCT, M_Habilitacao.MCD, M_Habilitacao.MediaAcessoES, M_Matricula.FK_Aluno "
        sql &= "FROM M_Turma INNER JOIN "
        sql &= "M_OfertaCurricular INNER JOIN "
        sql &= "M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN "
        sql &= "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        sql &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN "
        sql &= "M_Habilitacao ON M_Matricula.PK_Matricula = M_Habilitacao.FK_Matricula "
        ' Only classes from 2011 onward and qualification records modified on or after a fixed
        ' cutoff day are considered.
        sql &= "WHERE(M_Turma.AnoLectivo >= 2011) AND " & UtilService.SQLDateGreaterOrEqual(Habilitacao.ModifiedOnColumn.QualifiedName, New DateTime(2014, 7, 15).Date) & " "
        sql &= "GROUP BY M_Habilitacao.PK_Habilitacao, M_Habilitacao.FK_Matricula, M_Habilitacao.PAP, M_Habilitacao.FCT, M_Habilitacao.MCD, M_Habilitacao.MediaAcessoES, M_Matricula.FK_Aluno "
        ' Records with any of the four values at 0 are excluded, so incomplete qualifications are
        ' not reported.
        sql &= "HAVING (M_Habilitacao.MCD <> 0) AND (M_Habilitacao.MediaAcessoES <> 0) AND (M_Habilitacao.PAP <> 0) AND (M_Habilitacao.FCT <> 0) "
        DS = util.GetDataSet(cnn, sql)
        For Each DR As DataRow In DS.Tables(0).Rows
            Dim mcd As Decimal = DR.Try(Of Decimal)("MCD", 0)
            Dim fct As Decimal = DR.Try(Of Decimal)("FCT", 0)
            Dim pap As Decimal = DR.Try(Of Decimal)("PAP", 0)
            Dim NotaAcesso As Integer = DR.Try("MediaAcessoES", 0)
            Dim Fk_Aluno As Integer = DR.Try("FK_Aluno", 0)
            ' CInt rounds half to even, so 14.5 becomes 14 and 15.5 becomes 16; the stored value
            ' is compared after the same integer conversion.
            Dim NotaAcessoRecalculada As Integer = CInt(HabService.CalculaNotaMediaAcessoEnsinoSuperior(mcd, fct, pap))

            If NotaAcesso <> NotaAcessoRecalculada Then
                ' The student record is loaded only for mismatches, once per reported row.
                Dim ALuno As New DALIDENT.IdentAluno(Fk_Aluno)
                Ret.Rows.Add(ALuno.NumeroProcesso, ALuno.Nome, NotaAcesso, NotaAcessoRecalculada)
                Ret.AcceptChanges()
            End If
        Next

        Return Ret

    End Function

    ''' <summary>
    ''' Lists curricular offers whose Ordem differs from the order of their matrix entry, restricted
    ''' to offers with at least one enrolment line.
    ''' </summary>
    Public Function GetOfertasCurricularesComOrdemDiferenteMatriz() As List(Of DTODisciplinasTurma)
        Dim DS As DataSet
        Dim sql As String = ""
        Dim util As New UtilService
        Dim Ret As New List(Of DTODisciplinasTurma)

        sql = "SELECT M_OfertaCurricular.Ordem AS OrdemOferta, C_MatrizCurricular.Ordem AS OrdemMatriz, M_OfertaCurricular.PK_OfertaCurricular, M_Turma.FK_Ano, "
        sql &= "M_Turma.AnoLectivo, M_Turma.Designacao, C_Disciplina.NomeExtenso "
        sql &= "FROM M_OfertaCurricular INNER JOIN "
        sql &= "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN "
        sql &= "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular AND "
        ' The mismatch test sits in the join condition, so matching rows are filtered out before
        ' the other joins.
        sql &= "M_OfertaCurricular.Ordem <> C_MatrizCurricular.Ordem INNER JOIN "
        sql &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
        ' These joins exist only to require an enrolment, and the GROUP BY removes the duplicates
        ' they produce.
        sql &= "M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN "
        sql &= "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        sql &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        sql &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        sql &= "GROUP BY M_OfertaCurricular.Ordem, C_MatrizCurricular.Ordem, M_OfertaCurricular.PK_OfertaCurricular, C_Disciplina.NomeExtenso, M_OfertaCurricular.FK_Turma, "
        sql &= "M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Disciplina.NomeExtenso "
        DS = util.GetDataSet(cnn, sql)
        For Each DR As DataRow In DS.Tables(0).Rows
            Dim AnoSignificado As String = ""
            ' Years 14 and 15 get a label, and other year keys leave it empty.
            Select Case DR.Try("FK_Ano", 0)
                Case 14
                    AnoSignificado = "1(10) " & DR.Try(Of String)("Designacao", "")
                Case 15
                    AnoSignificado = "2(11) " & DR.Try(Of String)("Designacao", "")
            End Select
            ' The offer order goes first and the matrix order fifth, and the offer key is the
            ' value UpdateOrdemErradaOfertaCurricular later needs.
            Ret.Add(New DTODisciplinasTurma(DR.Try("OrdemOferta", 0), DR.Try(Of String)("NomeExtenso", ""), DR.Try("AnoLectivo", 0), 0, DR.Try("OrdemMatriz", 0), _
                                            AnoSignificado, "", DR.Try("PK_OfertaCurricular", 0), 0, "", 0))
        Next

        Return Ret

    End Function

    ''' <summary>
    ''' Overwrites the offer's Ordem with the matrix order; OrdemOferta is used only in the log
    ''' text, to record the old value.
    ''' </summary>
    Public Sub UpdateOrdemErradaOfertaCurricular(PKOfertaCurricular As Integer, OrdemMatriz As Integer, OrdemOferta As Integer,
                                                 LogUtilizador As String, EnderecoIP As String)
        Dim sql As String = ""
        Dim LogService As New LogService

        sql = "UPDATE M_OfertaCurricular SET Ordem = " & OrdemMatriz & " WHERE (PK_OfertaCurricular = " & PKOfertaCurricular & ") "
        UtilService.ExecuteSQL(cnn, sql)

        LogService.SaveLog("AUXILIO ORDEM ERRADA OFERTA CURRICULAR", EnderecoIP, "Atualizou PKOfertaCurricular:" & PKOfertaCurricular & " De:" & OrdemOferta & " Para:" & OrdemMatriz & "", "", Nothing, LogUtilizador)

    End Sub

    ''' <summary>
    ''' Creates the next-year class for a course offer when none exists in the target school year,
    ''' then copies the base class's curricular offers and their module distributions onto it.
    ''' </summary>
    Public Sub CreateTurmaNaoExisteNaOfertaCurso(IDTurmaBase As Integer, AnoLetivoNovaTurma As Integer)
        Dim PKNovaTurma As Integer
        Dim sql As String = ""
        Dim sqlTurma As String
        Dim util As New UtilService
        Dim TurmaBase As New Turma(IDTurmaBase)
        ' A missing base class ends the routine with no change.
        If TurmaBase.IsNew Then Exit Sub
        '------------------------------------------------------
        '---------QUERY VERIFICA SE TURMA EXISTE NA OFERTA CURSO-------------- 
        '------------------------------------------------------
        sqlTurma = "SELECT PK_Turma FROM M_Turma WHERE (AnoLectivo = " & AnoLetivoNovaTurma & ") AND (NumeroOfertaCurso = " & TurmaBase.NumeroOfertaCurso & ") GROUP BY PK_Turma"
        Dim DS = util.GetDataSet(cnn, sqlTurma)
        ' If the course offer already has any class in the target year, nothing is created, which
        ' keeps repeated calls from inserting duplicates.
        If DS.Tables(0).Rows.Count <> 0 Then Exit Sub

        '------------------------------------------------------
        '---------INSERT NA TABELA DE TURMA-------------- 
        '------------------------------------------------------
        sql = "insert into M_Turma (FK_Ano, AnoLectivo, Designacao, NumeroOfertaCurso, FK_ProfessorDirectorTurma, FK_ProfessorDirectorCurso, CreatedOn, CreatedBy, "
        sql &= "ModifiedOn, ModifiedBy, DTDiaSemanaAtende, FK_TempoLectivoDTTempoAtende, FK_EscolaAgrupamento, ExportarTurmaParaMISI, ExportarFSE) "
        ' The new class gets the base class's year key plus one (14 becomes 15), an empty
        ' designation and zeroed teacher links.
        sql &= "values (" & TurmaBase.Fk_Ano + 1 & ", " & AnoLetivoNovaTurma & ", '', " & TurmaBase.NumeroOfertaCurso & ", 0, 0, GETDATE(), 'AUXILIO GALMELIO TURMA NAO EXISTE CURSO', GETDATE(), 'AUXILIO GALMELIO TURMA NAO EXISTE CURSO', 0, 0, 1, 0, 1)"

        UtilService.ExecuteSQL(cnn, sql)

        '------------------------------------------------------
        '---------SE NAO FICAR BEM INTERROMPE EXECUCAO DO INSERT-------------- 
        '------------------------------------------------------
        PKNovaTurma = 0
        ' Re-running the lookup retrieves the key of the class just inserted; if it finds nothing,
        ' nothing more is written.
        DS = util.GetDataSet(cnn, sqlTurma)

        If DS.Tables(0).Rows.Count = 0 Then Exit Sub

        ' The first row is taken as the new class, because the existence check made sure none
        ' existed before the insert.
        PKNovaTurma = CInt(DS.Tables(0).Rows(0)(0))

        '------------------------------------------------------
        '---------ADICIONA NOS OFERTA CURRICULAS PARA TODAS AS DISCIPLINAS COM A NOVA TURMA-------------- 
        '------------------------------------------------------
        sql = "SELECT PK_OfertaCurricular, FK_DistribuicaoCurricular, Ordem "
        sql &= "FROM M_OfertaCurricular "
        ' The offers to copy are read from the base class, not the new one.
        sql &= "WHERE (FK_Turma = " & IDTurmaBase & ")"

        DS = util.GetDataSet(cnn, sql)
        For Each DR As DataRow In DS.Tables(0).Rows
            sql = "insert into M_OfertaCurricular (FK_DistribuicaoCurricular, CargaHoraria, Ordem, NumMaximoFaltas, FK_Turma, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, NumMaxFaltInjustificadas) "
            ' Each copied offer gets the base distribution key plus one, zero hours, zero absence
            ' limits and the base order.
            sql &= "VALUES (" & DR.Try("FK_DistribuicaoCurricular", 0) + 1 & " , 0," & vbTab & DR.Try("Ordem", 0) & "," & vbTab & "0," & vbTab & PKNovaTurma & ", 1, GETDATE(), 'AUXILIO GALMELIO TURMA NAO EXISTE CURSO', GETDATE(), 'AUXILIO GALMELIO TURMA NAO EXISTE CURSO', 0)"

            UtilService.ExecuteSQL(cnn, sql)

            '------------------------------------------------------------
            '---------PARA CADA ADICIONADA ADICIONA OS MODULOS DISTRIBUICAO-------------- 
            '------------------------------------------------------------
            sql = "SELECT MAX(PK_OfertaCurricular) AS Ultimo FROM M_OfertaCurricular "
            Dim PkUltimaOferta As Integer = 0
            Dim DSDist = util.GetDataSet(cnn, sql)
            If DSDist.Tables(0).Rows.Count <> 0 Then PkUltimaOferta = CInt(DSDist.Tables(0).Rows(0)(0))

            sql = "SELECT FK_ModuloCurricular "
            sql &= "FROM M_DistribuicaoModulo "
            ' Modules are read from the base offer and re-inserted for the new offer with order,
            ' number and hours set to 0.
            sql &= "WHERE (FK_OfertaCurricular = " & DR.Try("PK_OfertaCurricular", 0) & ")"

            Dim DSCM As DataSet = util.GetDataSet(cnn, sql)

            For Each rowCM As DataRow In DSCM.Tables(0).Rows
                sql = "INSERT INTO M_DistribuicaoModulo (FK_OfertaCurricular, FK_ModuloCurricular, Ordem, Precedencia, Numero, CargaHoraria, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, CargaHorariaTempos) "
                sql &= "VALUES (" & PkUltimaOferta & ", " & rowCM.Try("FK_ModuloCurricular", 0) & ", 0, NULL, 0, 0, GETDATE(), 'AUXILIO GALMELIO TURMA NAO EXISTE CURSO', GETDATE(), 'AUXILIO GALMELIO TURMA NAO EXISTE CURSO', 0)"
                UtilService.ExecuteSQL(cnn, sql)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the creation date of the log entry whose Tipo equals the given text, or a fixed
    ''' early date when no such entry exists.
    ''' </summary>
    Public Function GetDataAtualizacaoUtilizadores() As DateTime
        Dim log As New Log(Log.Columns.Tipo, "Cenas dos utilizadores")
        If log.IsNew Then
            Return New DateTime(1900, 1, 1).Date
        Else
            Return log.CreatedOn.Date
        End If
    End Function

End Class
End Namespace
