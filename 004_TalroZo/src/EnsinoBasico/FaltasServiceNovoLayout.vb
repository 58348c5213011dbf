' Records, deletes, justifies and totals student absences, and texts guardians about them. Most
' queries join an absence through its enrolment line, turn offer, curricular offer and curricular
' matrix to reach the student, class and discipline. Totals are returned as DataTables or
' dictionaries, and many of them also fold in the per-term FI and FJ numbers stored on
' AdicaoCurriculoAluno. Each write goes through a single-absence save or delete routine. That
' routine runs a collision check first for new absences and logs the old record before overwriting
' it. The collision check stores its reason for rejecting an absence in the LastError property,
' which the instance keeps between calls.
Imports TalroZo.EnsinoBasico.Vocacional
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper.ConnString

Namespace EnsinoBasico
Partial Public Class FaltasServiceNovoLayout

    ''' <summary>
    ''' Holds the message from the most recent rejected absence check. It is only written when
    ''' VerificaSeOAlunoPodeLevarAFaltar returns False, so a later successful check leaves the
    ''' previous text in place. Callers should read it right after a False result.
    ''' </summary>
    Private _LastError As String = ""
    Public ReadOnly Property LastError As String
        Get
            Return _LastError
        End Get
    End Property


#Region "BatchSave"

    ''' <summary>
    ''' Applies a batch of type changes keyed by absence id. An entry whose value is 0 is deleted at
    ''' once through ApagarFalta. Any other value becomes the new type of an existing absence. Ids
    ''' that load as new records are skipped, so this method never creates absences. Deletions run
    ''' during the loop, and the retyped records are saved together in one BatchSave at the end.
    ''' </summary>
    Public Sub GravarTipoFaltaEApagaSemTipo(dFaltas As Dictionary(Of Integer, Integer), user As String, ip As String)
        Dim colFaltas As New DALENSINOBASICO.MatriculaFaltumCollection
        Dim LogService As New LogService(user, ip)

        For Each kp In dFaltas
            If kp.Value = 0 Then
                ApagarFalta(kp.Key, user, ip)
            Else
                Dim faltaDb As New DALENSINOBASICO.MatriculaFaltum(kp.Key)
                If faltaDb.IsNew Then Continue For
                ' Logs the record's state before its type is overwritten, so the log keeps the
                ' previous type.
                LogService.SetLog(Of DALENSINOBASICO.MatriculaFaltum)("28C6D0B6-6486-4F39-99FA-674BB79E7D91", faltaDb)
                faltaDb.Fk_TipoFalta = kp.Value
                colFaltas.Add(faltaDb)
            End If


        Next


        ' One batch save for all retyped absences, stamped with the audit user built from user and
        ' ip. If the dictionary held only deletions or missing ids, the collection is empty here.
        colFaltas.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

    ''' <summary>
    ''' Deletes one regular absence by id through FaltasEliminaService, which takes the user and ip
    ''' for its own bookkeeping. GravaFaltaOuApagaSemTipoDefinido and GravarTipoFaltaEApagaSemTipo
    ''' both route type-0 requests here.
    ''' </summary>
    Public Sub ApagarFalta(IDMatriculaFalta As Integer, user As String, ip As String)
        Dim faltasService As FaltasEliminaService = New FaltasEliminaService(user, ip)
        faltasService.Delete(IDMatriculaFalta)
    End Sub

#End Region

#Region "ApagaFaltaNaoIntegrado"

    ''' <summary>
    ''' Deletes one absence of a student who is not integrated in the class. The record is loaded
    ''' and logged first, so the log holds what was removed.
    ''' </summary>
    Public Sub ApagaFaltasNaoIntegrado(faltaId As Integer, user As String, ip As String)
        Dim LogService As New LogService(user, ip)
        LogService.SetLog(Of DALENSINOBASICO.MatriculaFaltaNaoIntegrado)("9b7449d0a9034f42beed03b09ee7b114", New DALENSINOBASICO.MatriculaFaltaNaoIntegrado(faltaId))
        DALENSINOBASICO.MatriculaFaltaNaoIntegrado.Delete(faltaId)

    End Sub

#End Region

#Region "ApagarFaltasApoioIndividual"

    ''' <summary>
    ''' Deletes a single individual-support absence by id, logging the loaded record before the
    ''' delete.
    ''' </summary>
    Public Sub ApagaFaltasApoioIndividual(faltaId As Integer, user As String, ip As String)
        Dim LogService As New LogService(user, ip)
        LogService.SetLog(Of DALENSINOBASICO.SumarioFaltaApoioIndividual)("33DAE2D2-21CF-4425-BCDB-CAF885D56D44", New DALENSINOBASICO.SumarioFaltaApoioIndividual(faltaId))
        DALENSINOBASICO.SumarioFaltaApoioIndividual.Delete(faltaId)

    End Sub

#End Region

#Region "EliminarFaltasApoioIndividual"
    ''' <summary>
    ''' Deletes every individual-support absence attached to one support summary. The whole matching
    ''' collection is loaded and logged first. The delete then runs by the Fk_SumarioApoio column
    ''' rather than id by id.
    ''' </summary>
    Public Sub ApagaFaltasSumarioApoioIndividual(IDSumarioApoio As Integer, user As String, ip As String)
        Dim LogService As New LogService(user, ip)
        LogService.SetLog(Of DALENSINOBASICO.SumarioFaltaApoioIndividualCollection)("C7F010C3-BA6E-4498-85B7-8F8A7ABAA490", New DALENSINOBASICO.SumarioFaltaApoioIndividualCollection().Where(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio, IDSumarioApoio).Load())
        DALENSINOBASICO.SumarioFaltaApoioIndividual.Delete(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio, IDSumarioApoio)
    End Sub
#End Region

#Region "ListaPksAlunos"

    ''' <summary>
    ''' Lista aluno e faltas em que o aluno faltou em determinados tempos lectivos, dia num determinado dia
    ''' </summary>
    ''' <remarks>OLD: DaListaPksAlunosFaltaramDiasTemposLectivosDisciplinaAulasApoio</remarks>
    Public Function DaListaPksAlunosFaltaramDiasTemposLectivosDisciplinaAulasApoio(dataInicio As Date, dataTermo As Date, pkDisciplina As Integer) As Dictionary(Of String, List(Of Integer))
        ' Maps a session key to the students absent in it. The key is the zero-padded date, "#",
        ' the start time and "#", the support summary id. Every student absent in the same support
        ' session on the same day therefore lands in one list.
        Dim lista As New Dictionary(Of String, List(Of Integer))


        Dim strSql As String = DB.Select(
            DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " Fk_Aluno",
            DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.DataFalta & " DataFalta",
            DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio & " FK_Sumario",
            DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.HoraInicio & " HoraInicio").From(DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema).BuildSqlStatement()

        ' The filter is appended to the built SELECT and takes its values as parameters. Dates are
        ' truncated to their date part, so times on the inputs do not narrow the range.
        strSql &= " WHERE " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo AND " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina & " = @pkDisciplina"
        Dim gg As New GLOBAL_.UtilService

        Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strSql, Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date), Parameter("pkDisciplina", pkDisciplina))
        For Each dr As DataRow In dt.Rows
            Dim dt_ = gg.TryGetValue(Of String)(dr("DataFalta"), "")

            ' DataFalta is read as a string and reformatted when it parses as a date. Otherwise
            ' the raw text is used in the key.
            If IsDate(dt_) Then
                dt_ = CType(dt_, Date).To_ddmmyyyy_ZeroPadded
            End If
            ' A missing HoraInicio or summary id becomes an empty piece or 0 in the key. Absences
            ' lacking those values then group together under the date alone.
            Dim key As String = dt_ & "#" & dr.Try("HoraInicio") & "#" & dr.Try("FK_Sumario", 0)
            Dim pkAluno As Integer = dr("Fk_Aluno")

            ' Repeated keys append to the existing list. A student absent twice with the same key
            ' appears twice in that list.
            If lista.ContainsKey(key) Then
                lista(key).Add(pkAluno)
            Else
                lista(key) = {pkAluno}.ToList
            End If
        Next

        Return lista

    End Function

    ''' <summary>
    ''' Lists absence details for one class and date range. Column aliases in the SELECT match the
    ''' DTOAlunoFaltaDetalhes property names so ToTypedList can fill them. FKturma is not selected
    ''' here, so it stays 0 in the results.
    ''' </summary>
    Public Function DaListaPksAlunosFaltaramDiaTemposLectivosDisciplina(dataInicio As Date, dataTermo As Date, pkTurma As Integer, pkDisciplina As Integer, preEscolar As Boolean) As List(Of DTOAlunoFaltaDetalhes)


        Dim gg As New GLOBAL_.UtilService

        Dim strSql As String = DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " AlunoId",
                                      DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & " NumeroOrdem",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " Data",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " HoraInicio",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " HoraTermo",
                                      DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " OfertaTurnoId",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " TipoFaltaId",
                                      DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " DisciplinaId").From(DALENSINOBASICO.MatriculaFaltum.Schema).InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement()
        ' Filters on the student's enrolment class (Matricula.Fk_Turma), not the class on the
        ' curricular offer.
        strSql &= " WHERE " & gg.SQLIsBetweenParam(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "@dataInicio", "@dataTermo") & " AND " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma "

        ' Pre-school classes skip the discipline filter, so every discipline's absences in the
        ' range are returned. The pkDisciplina parameter is still passed but then is not
        ' referenced.
        If Not preEscolar Then
            strSql &= " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina "
        End If

        Using dt As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql, Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date), Parameter("pkTurma", pkTurma), Parameter("pkDisciplina", pkDisciplina))

            Return dt.ToTypedList(Of DTOAlunoFaltaDetalhes)

        End Using


    End Function


    ''' <summary>
    ''' Row shape filled by ToTypedList from the absence-detail queries, where each SQL alias has
    ''' the same name as a property. FKturma is only filled by DaFaltasTurmasEntreDatas, which
    ''' selects it.
    ''' </summary>
    Public Class DTOAlunoFaltaDetalhes
        Public Property AlunoId As Integer
        Public Property NumeroOrdem As Integer
        Public Property Data As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property TipoFaltaId As Integer
        Public Property OfertaTurnoId As Integer
        Public Property DisciplinaId As Integer
        Public Property FKturma As Integer

    End Class

    ''' <summary>
    ''' Single-class form of DaFaltasTurmasEntreDatas. It filters on the enrolment class and leaves
    ''' the discipline unfiltered.
    ''' </summary>
    Public Function DaListaPksAlunosFaltaramDiaTemposLectivosDisciplinas(dataInicio As Date, dataTermo As Date, pkTurma As Integer) As List(Of DTOAlunoFaltaDetalhes)

        Return DaFaltasTurmasEntreDatas(dataInicio, dataTermo, {pkTurma}, False)
    End Function

    ''' <summary>
    ''' Returns absence details for several classes in a date range, with FKturma filled from the
    ''' enrolment's class. The class ids are inlined into an IN list by BuildIN rather than passed
    ''' as parameters.
    ''' </summary>
    Public Function DaFaltasTurmasEntreDatas(dataInicio As Date, dataTermo As Date, pksTurma As IEnumerable(Of Integer), Optional turmaDaOfertaCurricular As Boolean = False) As List(Of DTOAlunoFaltaDetalhes)
        Dim gg As New GLOBAL_.UtilService

        Dim strSql As String = DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " AlunoId",
                                      DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & " NumeroOrdem",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " Data",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " HoraInicio",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " HoraTermo",
                                      DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " OfertaTurnoId",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " TipoFaltaId",
                                      DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " DisciplinaId",
                                      DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " FKturma").From(DALENSINOBASICO.MatriculaFaltum.Schema).InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement()
        strSql &= " WHERE " & gg.SQLIsBetweenParam(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "dataInicio", "dataTermo")

        ' turmaDaOfertaCurricular picks which class the ids are matched against. True uses the
        ' class owning the curricular offer of the absence's turn. False uses the class of the
        ' student's enrolment, and the two can differ for students attending another class's
        ' offer.
        If turmaDaOfertaCurricular Then
            strSql &= " AND " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(pksTurma, "")
        Else
            strSql &= " AND " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(pksTurma, "")
        End If
        Using dt As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql, Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))

            Return dt.ToTypedList(Of DTOAlunoFaltaDetalhes)

        End Using
    End Function

    ''' <summary>
    ''' Returns a raw DataTable of absences for a list of classes. It adds a DataFalta text column
    ''' holding each date formatted as zero-padded day-month-year.
    ''' </summary>
    Public Function DaListaPksAlunosFaltaramDiaTurmas(dataInicio As Date, dataTermo As Date, lPksTurma As List(Of Integer)) As DataTable

        ' DataFalta starts as an empty VARCHAR(10) column so it can be filled in after the query.
        ' The real date stays in the Data column.
        Dim strSql As String = DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " AS Fk_Aluno",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " AS Data",
                                      "CAST('' AS VARCHAR(10)) DataFalta",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " AS HoraInicio",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " AS HoraTermo",
                                      DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " AS Fk_OfertaTurno",
                                      DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " AS Fk_Disciplina",
                                     DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " AS Fk_Turma").From(DALENSINOBASICO.MatriculaFaltum.Schema).InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement()
        strSql &= " WHERE " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo AND " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(lPksTurma, "")
        Dim dt As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql, Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))
        Dim gg As New GLOBAL_.UtilService

        ' Result columns arrive read-only, so they are unlocked before DataFalta is written.
        dt.ColumnsAsReadOnly(False)
        For Each dr As DataRow In dt.Rows
            ' A missing or null Data falls back to 1 January 1900. A row with that date, or any
            ' date EData rejects, is skipped and keeps an empty DataFalta.
            Dim data As Date = dr.Try("Data", New Date(1900, 1, 1))
            If Not gg.EData(data) Then
                Continue For
            Else
                dr("DataFalta") = data.To_ddmmyyyy_ZeroPadded
                ' Accepting each row right away leaves the table with no pending changes, so
                ' callers see it as unmodified.
                dr.AcceptChanges()
            End If
        Next

        Return dt

    End Function

#End Region

#Region "Totais Faltas"

    ''' <summary>
    ''' Per-enrolment totals. Total counts justified and unjustified absences together, and FI is
    ''' the unjustified part already included in Total.
    ''' </summary>
    Public Class TotaisFaltasFIFJMatricula

        Public Property IdMatricula As Integer
        Public Property Total As Integer
        Public Property FI As Integer

        Public Sub New(idMatric As Integer, total As Integer, fi As Integer)
            Me.IdMatricula = idMatric
            Me.Total = total
            Me.FI = fi

        End Sub
    End Class

    ''' <summary>
    ''' Shape for a count of absences of one type. None of the shown methods fill it.
    ''' </summary>
    Friend Class TotaisFaltasPorTipo
        Public Property Fk_TipoFalta As Integer
        Public Property Faltas As Integer
    End Class

    ''' <summary>
    ''' devolve total faltas por matricula passada
    ''' devolve dictionary (matricula, TotaisFaltasInjustificadasMatricula(Total = total de faltas e FI = Total ja computadas nas faltas
    ''' </summary>
    Public Function DaTotaisFaltasDiasFJFI(pksMatriculas As List(Of Integer)) As Dictionary(Of Integer, TotaisFaltasFIFJMatricula)

        ' Returns, for each requested enrolment, the number of distinct absence days of type 1 or
        ' 4 and of type 1 alone, plus the stored per-term FI and FJ figures. Counting distinct
        ' dates means several absences on one day count once. For example, type 1 on three days
        ' and type 4 on two other days gives Total 5 and FI 3.
        Dim lista As New Dictionary(Of Integer, TotaisFaltasFIFJMatricula)
        ' The {0} placeholder is filled twice below with different type lists, so one template
        ' yields both the combined and the FI-only counts.
        Dim strSql = "SELECT " & _
            DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula, " & _
            "COUNT(DISTINCT " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") NFaltas " & _
            "FROM " & DALENSINOBASICO.Tables.MatriculaFaltum & " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & _
            DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " " & _
            "WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") &
            " AND FK_TipoFalta IN {0} " & _
            " GROUP BY " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula

        Dim dtTotalFJEFI As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql.FormatWith(GLOBAL_.UtilService.BuildIN({1, 4}, "")), SQL.EmptyParam)

        ' With no type 1 or 4 absences for any enrolment, an empty dictionary is returned.
        ' Enrolments are not zero-filled in that case, and the AdicaoCurriculoAluno figures are
        ' not added.
        If dtTotalFJEFI.Rows.Count = 0 Then
            Return lista
        End If


        Dim matrictotalFJEFI As Dictionary(Of Integer, Integer) = dtTotalFJEFI.ToDictionary(Of Integer, Integer)
        Dim dtFI As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql.FormatWith(GLOBAL_.UtilService.BuildIN({1}, "")), SQL.EmptyParam)
        Dim matrictotalFIDiasEdificios As New Dictionary(Of Integer, Integer)()
        If dtFI.Rows.Count > 0 Then
            matrictotalFIDiasEdificios = dtFI.ToDictionary(Of Integer, Integer)
        End If


        ' Every requested enrolment gets an entry, with 0 where the queries found nothing, so
        ' later lookups by id do not fail.
        For Each i As Integer In pksMatriculas
            Dim totalFJEFI As Integer = 0
            Dim fi As Integer = 0
            If matrictotalFIDiasEdificios.ContainsKey(i) Then
                fi = matrictotalFIDiasEdificios(i)
            End If

            If matrictotalFJEFI.ContainsKey(i) Then
                totalFJEFI = matrictotalFJEFI(i)
            End If

            lista(i) = New TotaisFaltasFIFJMatricula(i, totalFJEFI, fi)
        Next

        'Somar os Valores (faltas) da Adição curricular em FI e FJ

        Dim matrictotalFIEFJAdicao As DataTable = DB.Select(
            AdicaoCurriculoAluno.FaltasInjustificadas1PeriodoColumn.Sum("FI1P"),
            AdicaoCurriculoAluno.FaltasInjustificadas2PeriodoColumn.Sum("FI2P"),
            AdicaoCurriculoAluno.FaltasInjustificadas3PeriodoColumn.Sum("FI3P"),
            AdicaoCurriculoAluno.FaltasJustificadas1PeriodoColumn.Sum("FJ1P"),
            AdicaoCurriculoAluno.FaltasJustificadas2PeriodoColumn.Sum("FJ2P"),
            AdicaoCurriculoAluno.FaltasJustificadas3PeriodoColumn.Sum("FJ3P"),
            AdicaoCurriculoAluno.Fk_MatriculaColumn.Group("Fk_Matricula")).From(AdicaoCurriculoAluno.Schema).Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas).ExecuteDataSet().Tables(0)

        ' Adds the summed per-term figures from AdicaoCurriculoAluno. FI goes into both FI and
        ' Total, and FJ only into Total. Continuing the example, an extra 1 FI and 2 FJ turns
        ' Total 5 and FI 3 into Total 8 and FI 4.
        For Each dr As DataRow In matrictotalFIEFJAdicao.Rows
            Dim fkMatricula As Integer = dr.Try("Fk_Matricula", 0)
            Dim fi As Integer = dr.Try("FI1P", 0) + dr.Try("FI2P", 0) + dr.Try("FI3P", 0)
            Dim fj As Integer = dr.Try("FJ1P", 0) + dr.Try("FJ2P", 0) + dr.Try("FJ3P", 0)

            ' The lookup relies on the zero-filling loop above, since the curriculum query is
            ' limited to the same enrolment ids.
            With lista(fkMatricula)
                .Total += fj + fi
                .FI += fi
            End With
        Next

        Return lista
    End Function


    ''' <summary>
    ''' Lista faltas por aluno
    ''' Ao contrário das outras funções do género esta função conta as faltas mesmo que tenham sumários GENS
    ''' </summary>
    Public Function DaTotaisFaltasPercursoAluno(pksMatriculas As List(Of Integer), groupDate As Boolean) As Dictionary(Of Integer, Integer)
        ' Returns total absences per enrolment across all types, plus every stored FI and FJ
        ' figure from AdicaoCurriculoAluno. groupDate counts distinct absence dates instead of
        ' absence rows.
        Dim gg As New GLOBAL_.UtilService
        Dim lista As New Dictionary(Of Integer, Integer)

        Dim strSql = "SELECT " & _
DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula, " & _
"COUNT({0}) NFaltas " & _
            "FROM " & DALENSINOBASICO.Tables.MatriculaFaltum & " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & _
            DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " " & _
            "WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") &
            " GROUP BY " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula


        ' COUNT(*) counts every absence row. COUNT(DISTINCT date) counts each day once, so three
        ' absences on one day give 3 or 1.
        Dim toselect = If(groupDate, "DISTINCT " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "*")

        ' Key 0 is always present with 0, alongside a zero entry for every requested enrolment.
        lista(0) = 0
        For Each i As Integer In pksMatriculas
            lista(i) = 0
        Next

        Dim dtTotaisFaltas = SQL.Q(SubsonicProviderHelpers.Basico, strSql.FormatWith(toselect), SQL.EmptyParam)


        Dim dtAdicaoFaltas As DataTable = DB.Select(
            AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " AS FI1P",
            AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " AS FI2P",
            AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " AS FI3P",
            AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " AS FJ1P",
            AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " AS FJ2P",
            AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " AS FJ3P",
            AdicaoCurriculoAluno.Columns.Fk_Matricula & " AS Fk_Matricula"
                ).From(AdicaoCurriculoAluno.Schema).Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas).ExecuteDataSet().Tables(0)

        ' The curriculum figures are added only inside this loop, so an enrolment with no absence
        ' rows keeps 0 even if AdicaoCurriculoAluno holds values for it.
        For Each dr As DataRow In dtTotaisFaltas.Rows
            Dim nFaltas As Integer = dr("NFaltas")
            Dim fkMatricula As Integer = dr("Fk_Matricula")

            ' Sums all three terms' FI and FJ for the enrolment. For example, 4 counted absences
            ' plus FI1=1 and FJ3=2 gives 7.
            Dim aa() = dtAdicaoFaltas.Select("Fk_Matricula = " & fkMatricula)
            For Each row As DataRow In aa
                For i As Integer = 1 To 3
                    nFaltas += row.Try("FI" & i & "P", 0) + row.Try("FJ" & i & "P", 0)
                Next
            Next

            lista(fkMatricula) = nFaltas
        Next

        Return lista
    End Function

#End Region

#Region "Get Data Table Faltas"

    ''' <summary>
    ''' Devolve numero de faltas por periodo
    ''' </summary>
    Public Function DaListaNumeroFaltasPorPeriodo(pkTurma As Integer, dataInicio As Date, dataTermo As Date, periodos As List(Of Integer), Optional soFIeFJ As Boolean = True) As DataTable
        ' Counts absences for one class grouped by type, enrolment, discipline, option group,
        ' class and date. It can then append stored per-term figures as extra rows.
        Dim gg As New GLOBAL_.UtilService

        Dim strSql = DB.Select(MatriculaFaltum.Fk_TipoFaltaColumn.Count("Faltas"),
                            MatriculaFaltum.Fk_TipoFaltaColumn.Group("Fk_TipoFalta"),
                            LinhaMatricula.Fk_MatriculaColumn.Group("Fk_Matricula"),
                            MatrizCurricular.Fk_DisciplinaColumn.Group("Fk_Disciplina"),
                            MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"),
                            DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.Group(""),
                            MatriculaFaltum.DataFaltaColumn.Group("DataFalta")).
        From(MatriculaFaltum.Schema).
        InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement

        ' The class and date conditions sit in HAVING because both columns are in the GROUP BY.
        ' Each group is therefore kept or dropped as a whole.
        strSql &= " HAVING " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma AND " &
            gg.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "dataInicio", "dataTermo")
        ' When soFIeFJ is True, only types 1 and 4 are counted, which are the types the FI and FJ
        ' rows below also use.
        If soFIeFJ Then
            strSql &= " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 4)"
        End If
        Dim dtFaltas As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strSql, Parameter("pkTurma", pkTurma), Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))


        ' Stored figures are appended only when every requested period is 1, 2 or 3. An empty list
        ' also passes this test but adds nothing, because the inner loop has no periods.
        If periodos.All(Function(x) x.IsIn(1, 2, 3)) Then
            Dim dtAdicao = DB.Select(AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " FJ1",
                                     AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " FI1",
                                     AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " FJ2",
                                     AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " FI2",
                                     AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " FJ3",
                                     AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " FI3",
                                     AdicaoCurriculoAluno.Columns.Fk_Matricula & " FK_Matricula",
                                     AdicaoCurriculoAluno.Columns.Fk_Disciplina & " FK_Disciplina").
            From(AdicaoCurriculoAluno.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn).
            Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0)

            For Each dr As DataRow In dtAdicao.Rows
                Dim pkMatricula As Integer = dr.Try("Fk_Matricula", 0)
                Dim pkDisciplina As Integer = dr.Try("Fk_Disciplina", 0)
                For Each periodo In periodos
                    Dim fi As Integer = dr.Try("FI" & periodo, 0)
                    Dim fj As Integer = dr.Try("FJ" & periodo, 0)
                    ' Each appended row follows the query's column order: count, type, enrolment,
                    ' discipline, option group 0, class, and dataInicio as the date. For example,
                    ' periods {1,2} with FI1=2, FJ1=0, FI2=1 and FJ2=3 add four rows: (2,1),
                    ' (0,4), (1,1) and (3,4).
                    dtFaltas.Rows.Add(fi, 1, pkMatricula, pkDisciplina, 0, pkTurma, dataInicio)
                    dtFaltas.Rows.Add(fj, 4, pkMatricula, pkDisciplina, 0, pkTurma, dataInicio)
                Next
            Next
            ' Accepting the changes marks the appended rows as unchanged, so they look like query
            ' results to callers.
            dtFaltas.AcceptChanges()
        End If

        Return dtFaltas
    End Function

    ''' <summary>
    ''' Same as the class-level period count, but grouped only by type and enrolment. Appended rows
    ''' therefore carry just count, type and enrolment.
    ''' </summary>
    Public Function DaListaNumeroFaltasSemDisciplinaPorPeriodo(pkTurma As Integer, dataInicio As Date, dataTermo As Date, periodos As List(Of Integer), Optional soFIeFJ As Boolean = True) As DataTable

        Dim sql = DB.Select(MatriculaFaltum.Fk_TipoFaltaColumn.Count("Faltas"),
                            MatriculaFaltum.Fk_TipoFaltaColumn.Group("Fk_TipoFalta"),
                            LinhaMatricula.Fk_MatriculaColumn.Group("Fk_Matricula")).
                                    From(MatriculaFaltum.Schema).
                                    InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                    Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
                                    And(MatriculaFaltum.Columns.DataFalta).IsBetweenAnd(dataInicio.Date, dataTermo.Date)
        If soFIeFJ Then
            ' The fluent query object is extended in place, so the type filter becomes part of the
            ' query executed below.
            sql.And(MatriculaFaltum.Columns.Fk_TipoFalta).In(1, 4)
        End If

        Dim dtFaltas As DataTable = sql.ExecuteDataSet.Tables(0)


        If periodos.All(Function(x) x.IsIn(1, 2, 3)) Then
            Dim dtAdicao = DB.Select(AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " FJ1",
                                     AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " FI1",
                                     AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " FJ2",
                                     AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " FI2",
                                     AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " FJ3",
                                     AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " FI3",
                                     AdicaoCurriculoAluno.Columns.Fk_Matricula & " FK_Matricula").
                            From(AdicaoCurriculoAluno.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn).
                            Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0)

            For Each dr As DataRow In dtAdicao.Rows
                Dim pkMatricula As Integer = dr.Try("Fk_Matricula", 0)
                For Each periodo In periodos
                    Dim fi As Integer = dr.Try("FI" & periodo, 0)
                    Dim fj As Integer = dr.Try("FJ" & periodo, 0)
                    dtFaltas.Rows.Add(fi, 1, pkMatricula)
                    dtFaltas.Rows.Add(fj, 4, pkMatricula)
                Next
            Next
            dtFaltas.AcceptChanges()
        End If

        Return dtFaltas
    End Function

    ''' <summary>
    ''' Recebe um data table com cada linha de dia e se esta justificada
    ''' </summary>
    ''' <remarks>e.g.: Dim dt as DataTable = DaFaltas(...)
    ''' If dt.Rows.Count > 0 Then
    '''     Dim totalInjustificadas As Integer = dt.Compute("SUM(Faltas)", "FK_TipoFalta = 1")
    '''     Dim totalJustificadas As Integer = dt.Compute("SUM(Faltas)", "FK_TipoFalta = 4")
    ''' End If
    ''' </remarks>
    Public Function DaListaNumeroFaltasPorPeriodo(pksMatriculas As IEnumerable(Of Integer), dataInicio As Date, dataTermo As Date, pksDisciplinas As IEnumerable(Of Integer),
                                                  periodo As Integer, soFIeFJ As Boolean,
                                                  adicionarFaltasRecuperadas As Boolean) As DataTable

        ' Counts absences per type, enrolment, discipline, option group, class, matrix and
        ' secondary discipline type for the given enrolments and disciplines. It can then subtract
        ' recovered absences and add one term's stored figures. The result is meant to be totalled
        ' with Compute as the doc example shows.
        Dim strSql As String = DB.Select("COUNT(" & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & ") Faltas",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta",
                                      LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula",
                                      MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                                      MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                      OfertaCurricular.Columns.Fk_Turma & " Fk_Turma",
                                      MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular",
                                      CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).From(DALENSINOBASICO.MatriculaFaltum.Schema).
        InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
        LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).BuildSqlStatement() &
        " WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") &
        " AND " & MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "") &
        " AND " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo"

        If soFIeFJ Then
            strSql &= " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 4)"
        End If

        ' The GROUP BY lists the same non-aggregated columns as the SELECT, in the same order.
        ' That order also fixes the column positions that Rows.Add relies on further down.
        strSql &= " GROUP BY " &
            String.Join(", ", {MatriculaFaltum.Columns.Fk_TipoFalta,
                                                     LinhaMatricula.Columns.Fk_Matricula,
                                                     MatrizCurricular.Columns.Fk_Disciplina,
                                                     MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                     OfertaCurricular.Columns.Fk_Turma,
                                                     MatrizCurricular.Columns.Pk_MatrizCurricular,
                                                     CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina})
        Dim dtFaltas As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql, Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))

        Dim dadosExtraTurma As New DadosExtraTurmaService

        'Somar os Valores(faltas) da Adição curricular em FI e FJ1o Aceder áRelação AdiçãoCurriculoAluno.Faltas seja qual for a disciplina, 
        'Criar Faltas FI e Fj correspondentes ao que está guardado em AdiçãoCurricularAluno.
        '2o acrescentar estas faltas ao datatable final, apenas para o curriculoaluno.disciplina 

        If adicionarFaltasRecuperadas Then
            Dim turmaService As New TurmaServiceNovoLayout
            Dim estatutoAluno As New EstatutoAlunoService
            Dim estatutoAlunoVoc As New Vocacional.EstatutoAlunoService()
            ' Looks up the teaching levels of every class in the result once, so each row can be
            ' checked against its class below.
            Dim dicAnoTurma = turmaService.VerificaAnoTurmaPelasTurmas(dtFaltas.Distinct("Fk_Turma"))

            Dim dtFaltasRecuperadas = New DataTable()

            ' Clone copies only the columns, giving a table with the same layout to collect the
            ' negative recovery rows.
            dtFaltasRecuperadas = dtFaltas.Clone


            For Each dr As DataRow In dtFaltas.Rows
                Dim anoTurma = dicAnoTurma(dr.Try("Fk_Turma", 0))
                Dim pkMatrizCurricular As Integer = dr.Try("PK_MatrizCurricular", 0)
                Dim pkMatricula As Integer = dr.Try("Fk_Matricula", 0)
                Dim pkTipoFalta As Integer = dr.Try("Fk_TipoFalta", 0)
                Dim pkDisciplina As Integer = dr.Try("Fk_Disciplina", 0)
                Dim pkGrupoOpcaoDisciplinar As Integer = dr.Try("Fk_GrupoOpcaoDisciplinar", 0)
                Dim pkTipoDdisciplina As Integer = dr.Try(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                Dim pkTurma As Integer = dr.Try("Fk_Turma", 0)

                ' The class configuration decides whether recovered absences reduce the counts. If
                ' RecuperacaoFaltasContaParaLimites is off, the row gets no adjustment.
                Dim sumConfigTurma As InovarDal.DataStructRegular.ConfigTurmaSumario = dadosExtraTurma.Get(Of InovarDal.DataStructRegular.ConfigTurmaSumario)(pkTurma)
                Dim faltasRecuperadas As Integer = 0
                If sumConfigTurma.RecuperacaoFaltasContaParaLimites Then
                    ' CEF classes take recovery totals from EstatutoAlunoService, converted using
                    ' the class lesson length in minutes. Vocacional classes add up the per-module
                    ' recoveries. Other levels, and types other than 1 and 4, get no adjustment.
                    If anoTurma(NivelEnsino.CEF) Then
                        If pkTipoFalta = 1 Then
                            faltasRecuperadas = estatutoAluno.DaTotalFaltasRecuperaInjustificadas(pkMatricula, pkMatrizCurricular, sumConfigTurma.MinutosTempoLectivo)
                        ElseIf pkTipoFalta = 4 Then
                            faltasRecuperadas = estatutoAluno.DaTotalFaltasRecuperaJustificadas(pkMatricula, pkMatrizCurricular, sumConfigTurma.MinutosTempoLectivo)
                        End If
                    ElseIf anoTurma(NivelEnsino.Vocacional) Then
                        If pkTipoFalta = 1 Then
                            faltasRecuperadas = estatutoAlunoVoc.ListarRecuperacaoFaltasPorModulo(pkMatricula, pkMatrizCurricular).Sum(Function(x) x.FaltasInjustificadas)
                        ElseIf pkTipoFalta = 4 Then
                            faltasRecuperadas = estatutoAlunoVoc.ListarRecuperacaoFaltasPorModulo(pkMatricula, pkMatrizCurricular).Sum(Function(x) x.FaltasJustificadas)
                        End If
                    End If
                End If

                If faltasRecuperadas = 0 Then Continue For

                ' The recovery is added as a negative count with the same grouping keys, so
                ' summing Faltas gives the net figure. For example, 5 type-1 absences with 2
                ' recovered give rows 5 and -2, which sum to 3.
                dtFaltasRecuperadas.Rows.Add(-faltasRecuperadas, pkTipoFalta, pkMatricula, pkDisciplina, pkGrupoOpcaoDisciplinar, pkTurma, pkMatrizCurricular, pkTipoDdisciplina)
            Next

            ' Merging puts the negative rows after the query rows in the same table.
            dtFaltas.Merge(dtFaltasRecuperadas)
            dtFaltas.AcceptChanges()

        End If

        ' A periodo of 1, 2 or 3 selects that term's FJ and FI columns from AdicaoCurriculoAluno,
        ' aliased as FJ and FI.
        If periodo > 0 Then
            Select Case periodo
                Case 1
                    strSql = AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " AS FJ, " & DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " AS FI, "

                Case 2
                    strSql = AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " AS FJ, " & DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " AS FI, "
                Case 3
                    strSql = AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " AS FJ, " & DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " AS FI, "
            End Select
            strSql &= AdicaoCurriculoAluno.Columns.Fk_Matricula & " AS Fk_Matricula, " & AdicaoCurriculoAluno.Columns.Fk_Disciplina & " AS Fk_Disciplina"

            Dim dtAdicao As DataTable = DB.Select(strSql).From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema).Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas).
                And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplinas).ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dtAdicao.Rows
                Dim fi As Integer = dr.Try("FI", 0)
                Dim fj As Integer = dr.Try("FJ", 0)
                Dim pkMatricula As Integer = dr.Try("Fk_Matricula", 0)
                Dim pkDisciplina As Integer = dr.Try("Fk_Disciplina", 0)
                ' The stored figures are added as one type 1 row and one type 4 row per enrolment
                ' and discipline. Columns after the option group stay null.
                dtFaltas.Rows.Add(fi, 1, pkMatricula, pkDisciplina, 0)
                dtFaltas.Rows.Add(fj, 4, pkMatricula, pkDisciplina, 0)
            Next
            dtFaltas.AcceptChanges()
        End If

        Return dtFaltas

    End Function

    ''' <summary>
    ''' Recebe um data table com cada linha de dia e se esta justificada
    ''' </summary>
    ''' <remarks>e.g.: Dim dt as DataTable = DaFaltas(...)
    ''' If dt.Rows.Count > 0 Then
    '''     Dim totalInjustificadas As Integer = dt.Compute("SUM(Faltas)", "FK_TipoFalta = 1")
    '''     Dim totalJustificadas As Integer = dt.Compute("SUM(Faltas)", "FK_TipoFalta = 4")
    ''' End If
    ''' </remarks>
    Public Function DaListaNumeroFaltasPorPeriodo(pkMatricula As Integer, dataInicio As Date, dataTermo As Date, pkDisciplina As Integer, periodos As List(Of Integer)) As DataTable

        ' Single-enrolment, single-discipline version that returns only count and type. The stored
        ' figures for each requested period are appended as one FI row and one FJ row.
        Dim gg As New GLOBAL_.UtilService

        Dim strSql As String = DB.Select("COUNT(" & MatriculaFaltum.Columns.Fk_TipoFalta & ") Faltas",
                                      MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta").
        From(MatriculaFaltum.Schema).
        InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement() &
        " WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula AND " &
        MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina AND " & gg.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "dataInicio", "dataTermo") &
        " GROUP BY " & MatriculaFaltum.Columns.Fk_TipoFalta


        Dim dtFaltas As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strSql, Parameter("pkMatricula", pkMatricula), Parameter("pkDisciplina", pkDisciplina), Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))


        If periodos.All(Function(x) x.IsIn(1, 2, 3)) Then

            Dim dtAdicao As DataTable = DB.Select(AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " FJ1",
                                                  AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " FI1",
                                                  AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " FJ2",
                                                  AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " FI2",
                                                  AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " FJ3",
                                                  AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " FI3").
            From(AdicaoCurriculoAluno.Schema).
            Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
            And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).ExecuteDataSet.Tables(0)

            ' Adds one FI row and one FJ row per period, even when there are no
            ' AdicaoCurriculoAluno rows. For example, periods {1,3} with no stored data add four
            ' zero rows.
            For Each i As Integer In periodos
                Dim totalFI As Integer = 0
                Dim totalFJ As Integer = 0
                For Each dr As DataRow In dtAdicao.Rows
                    totalFI += dr.Try("FI" & i, 0)
                    totalFJ += dr.Try("FJ" & i, 0)
                Next
                dtFaltas.Rows.Add(totalFI, 1)
                dtFaltas.Rows.Add(totalFJ, 4)
            Next
            dtFaltas.AcceptChanges()
        End If

        Return dtFaltas

    End Function

    ''' <summary>
    ''' Counts absences per type, enrolment, discipline and option group. It always adds the stored
    ''' FI and FJ figures for all three terms, with no period filter.
    ''' </summary>
    Public Function DaListaNumeroFaltas(pksMatriculas As List(Of Integer), dataInicio As Date, dataTermo As Date, pksDisciplinas As IEnumerable(Of Integer), Optional soFIeFJ As Boolean = True) As DataTable
        Dim gg As New GLOBAL_.UtilService

        Dim strSql As String = DB.Select("COUNT(" & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & ") Faltas",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta",
        LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula",
        MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar"
        ).
        From(DALENSINOBASICO.MatriculaFaltum.Schema).
        InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement() &
        " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") &
        " AND " & MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "") &
        " AND " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo"

        If soFIeFJ Then
            strSql &= " AND " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 4)"
        End If

        strSql &= " GROUP BY " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & ", " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & "," & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & _
            ", " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar

        Dim dtFaltas As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strSql, Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))

        'Somar os Valores(faltas) da Adição curricular em FI e FJ

        Dim dtAdicao As DataTable = DB.Select(AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " AS FJ1",
                                              AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " AS FI1",
                                              AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " AS FJ2",
                                              AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " AS FI2",
                                              AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " AS FJ3",
                                              AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " AS FI3",
                                              AdicaoCurriculoAluno.Columns.Fk_Matricula & " AS Fk_Matricula",
                                              AdicaoCurriculoAluno.Columns.Fk_Disciplina & " AS Fk_Disciplina").
        From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema).
        Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas).
        And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplinas).ExecuteDataSet.Tables(0)

        ' Each AdicaoCurriculoAluno row becomes one FI row and one FJ row that total the three
        ' terms. For example, FI1=1, FI2=0 and FI3=2 give an FI row of 3.
        For Each dr As DataRow In dtAdicao.Rows
            Dim pkMatricula As Integer = dr("Fk_Matricula")
            Dim pkDisciplina As Integer = dr("Fk_Disciplina")

            Dim totFI As Integer = 0
            Dim totFJ As Integer = 0

            For i As Integer = 1 To 3
                totFI += gg.TryGetValue(Of Integer)(dr("FI" & i), 0)
                totFJ += gg.TryGetValue(Of Integer)(dr("FJ" & i), 0)
            Next

            dtFaltas.Rows.Add(totFI, 1, pkMatricula, pkDisciplina, 0)
            dtFaltas.Rows.Add(totFJ, 4, pkMatricula, pkDisciplina, 0)

        Next
        dtFaltas.AcceptChanges()


        Return dtFaltas

    End Function

    ''' <summary>
    ''' Decides whether a new absence of pkTipoFalta may be marked for the student at this day and
    ''' start time, given the types already there. It returns False and sets LastError when it
    ''' refuses.
    ''' </summary>
    Public Function VerificaSeOAlunoPodeLevarAFaltar(pkMatricula As Integer, pkTipoFalta As Integer, dia As Date, horainicio As String, pkLinhaMatricula As Integer, VeSeAlunoJaTemSumario As Boolean) As Boolean
        ' The absence types allowed to coexist with others in the same slot, taken from
        ' UtilService.
        Dim faltassemhorasparalelas As Integer() = New UtilService().GetAbsencesTypeCanBeMarkedSameTimeWithOthers

        Dim tiposFaltasAAlunos As List(Of Integer)
        ' With VeSeAlunoJaTemSumario set, absences on any of the enrolment's lines count.
        ' Otherwise only the given enrolment line is checked.
        If VeSeAlunoJaTemSumario Then
            tiposFaltasAAlunos = Me.DaListaTipoFaltasDoMomento(pkMatricula, dia, horainicio)
        Else
            tiposFaltasAAlunos = Me.DaListaTipoFaltasDoMomento(pkMatricula, pkLinhaMatricula, dia, horainicio)
        End If

        ' The same type already in this slot is refused outright, so an absence is never
        ' duplicated.
        If tiposFaltasAAlunos.Contains(pkTipoFalta) Then
            _LastError = "Falta já existente."
            Return False
        End If

        Dim listaIntersecao As IEnumerable(Of Integer) = tiposFaltasAAlunos.Intersect(faltassemhorasparalelas)
        Dim total = listaIntersecao.Count
        Dim tiposFaltasAAlunosMesmoTempo = tiposFaltasAAlunos.Count
        'Caso todas as faltas existentes possam ser marcadas com em mais faltas
        If total > tiposFaltasAAlunosMesmoTempo Then
            _LastError = "Não é possível marcar mais faltas neste momento."
            Return False
        ElseIf tiposFaltasAAlunos.Where(Function(x) Not faltassemhorasparalelas.Contains(x)).Count > 0 AndAlso Not faltassemhorasparalelas.Contains(pkTipoFalta) Then
            _LastError = "Não é possível marcar outra falta neste momento."
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Lists the distinct absence types the enrolment already has at this date and start time, on
    ''' any of its enrolment lines.
    ''' </summary>
    Public Function DaListaTipoFaltasDoMomento(pkMatricula As Integer, dia As Date, horaInicio As String) As List(Of Integer)
        Using dt As DataTable = SQL.Q(DB_NAME, DB.Select(DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " FK_TipoFalta").
                                                                                        From(DALENSINOBASICO.MatriculaFaltum.Schema).
                                                                                        InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
                                                                                        BuildSqlStatement() &
                                                                                        " WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula AND " &
                                                                                        DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " = @dia AND " &
                                                                                        DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " = @horaInicio", Parameter("pkMatricula", pkMatricula), Parameter("dia", dia.Date), Parameter("horaInicio", horaInicio))
            Return dt.Distinct("FK_TipoFalta")

        End Using

    End Function

    ''' <summary>
    ''' Same as the overload above, but limited to one enrolment line. A zero id, an empty date or a
    ''' blank start time returns an empty list without querying.
    ''' </summary>
    Public Function DaListaTipoFaltasDoMomento(pkMatricula As Integer, pkLinhaMatricula As Integer, dia As Date, horaInicio As String) As List(Of Integer)

        If pkMatricula = 0 OrElse pkLinhaMatricula = 0 OrElse dia = Nothing OrElse String.IsNullOrWhiteSpace(horaInicio) Then
            Return New List(Of Integer)
        End If

        Dim Sql = DB.Select(DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta).From(DALENSINOBASICO.MatriculaFaltum.Schema).
                                    InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
                                    Where(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(pkLinhaMatricula).
                                    And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                                    And(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta).IsEqualTo(dia.Date).
                                    And(DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio).IsEqualTo(horaInicio)

        Dim dt As DataTable = Sql.ExecuteDataSet.Tables(0)

        Return dt.Distinct(MatriculaFaltum.Columns.Fk_TipoFalta)

    End Function

    ''' <summary>
    ''' Returns, for each requested enrolment line, a two-item list holding the absence type and the
    ''' absence id for the given slot.
    ''' </summary>
    Public Function DaListaPksTipoFaltaAlunos(pksLinhaMatricula As List(Of Integer), horainicio As String, horatermo As String, data As Date) As Dictionary(Of Integer, List(Of Integer))
        ''' 1. criar um dictionary
        ''' 2. adicionar todos os pk linhas matricula pedidas
        ''' 3. Fazer Query para ir buscar tipo falta do aluno
        ''' 4. Validar se o aluno tem aluno e preencher o dictionary

        Dim lista As New Dictionary(Of Integer, List(Of Integer))
        ' Every requested line starts as {0, 0}, so lines without an absence in this slot still
        ' have an entry.
        For Each i As Integer In pksLinhaMatricula
            lista(i) = {0, 0}.ToList
        Next

        Dim gg As New GLOBAL_.UtilService
        Dim strSql As String = DB.Select(
                DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " AS Fk_TipoFalta",
                DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " AS Fk_LinhaMatricula",
                DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta & " AS Pk_MatriculaFalta"
                ).From(DALENSINOBASICO.MatriculaFaltum.Schema).BuildSqlStatement()

        strSql &= " WHERE " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " IN " & GLOBAL_.UtilService.BuildIN(pksLinhaMatricula, "") & " AND " &
            DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " = @horainicio AND " &
            DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " = @horatermo AND " & gg.SQLDateEqual(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, " @data")


        Using dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strSql, Parameter("horainicio", horainicio), Parameter("horatermo", horatermo), Parameter("data", data.Date))

            For Each dr As DataRow In dt.Rows
                ' A match overwrites the pair with {type, absence id}. If a line has several
                ' absences in the same slot, the last row read wins.
                lista(CInt(dr("Fk_LinhaMatricula"))) = {CInt(dr("Fk_TipoFalta")), CInt(dr("Pk_MatriculaFalta"))}.ToList
            Next

        End Using


        Return lista

    End Function
#End Region

#Region "Grava faltas"

    ''' <summary>
    ''' Saves or deletes each DTO through GravaFaltaOuApagaSemTipoDefinido. It returns enrolment
    ''' line to resulting absence id, where 0 means deleted or refused. A line appearing twice keeps
    ''' the id from its last DTO.
    ''' </summary>
    Public Function GravaFaltas(lFaltas As List(Of DTOFalta), user As String, ip As String, VeSeAlunoJaTemSumario As Boolean) As Dictionary(Of Integer, Integer)

        Dim dFaltasAulaTest As New Dictionary(Of Integer, Integer)

        For Each falta As DTOFalta In lFaltas

            Dim pkfalta As Integer = GravaFaltaOuApagaSemTipoDefinido(falta.PK_MatriculaFalta, falta.DataFalta, falta.HoraInicio, falta.HoraTermo, falta.FK_TipoFalta, falta.FK_LinhaMatricula, falta.FK_MatrizModuloVocacional, user, ip, VeSeAlunoJaTemSumario)
            dFaltasAulaTest(falta.FK_LinhaMatricula) = pkfalta
        Next

        Return dFaltasAulaTest

    End Function

    ''' <summary>
    ''' Saves absences of students who are not integrated in the class, attaching each one to the
    ''' given substitution summary. Entries marked ParaApagar are set to type 0 so the save routine
    ''' deletes them.
    ''' </summary>
    Public Sub GravaFaltaAlunoNaoIntegrado(faltas As List(Of DTOAlunoFaltas), user As String, ip As String, idSumario As Integer)
        For Each dto As DTOAlunoFaltas In faltas
            For Each falta In dto.Faltas
                If falta.ParaApagar Then
                    falta.FK_TipoFalta = 0
                End If
                GravaFaltaOuApagaSemTipoDefinidoIntegrado(falta.PK_MatriculaFalta, dto.Data, dto.HoraInicio, dto.HoraTermo, falta.FK_TipoFalta, dto.FK_Matricula, user, ip, idSumario)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Grava os seus filhos, com apagar e gravar. Faltas e terminado o ciclo!! mais nada num caminho!
    ''' </summary>
    Public Sub GravaFaltaAluno(faltas As List(Of DTOAlunoFaltas), user As String, ip As String, VeSeAlunoJaTemSumario As Boolean)
        ' Type 0 is the delete signal for the save routine, so ParaApagar entries are removed
        ' rather than saved. Date, times, enrolment line, module and justification motive come
        ' from the parent DTO.
        For Each _DTOAluno As DTOAlunoFaltas In faltas
            For Each falta In _DTOAluno.Faltas
                If falta.ParaApagar Then
                    falta.FK_TipoFalta = 0
                End If
                GravaFaltaOuApagaSemTipoDefinido(falta.PK_MatriculaFalta, _DTOAluno.Data, _DTOAluno.HoraInicio, _DTOAluno.HoraTermo, falta.FK_TipoFalta, _DTOAluno.FK_LinhaMatricula, _DTOAluno.FK_MatrizModuloVocacional, _DTOAluno.IdMotivoFJ, user, ip, VeSeAlunoJaTemSumario)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Flat-list version of GravaFaltaAluno. It calls the overload without a justification motive,
    ''' so motives on existing records stay untouched.
    ''' </summary>
    Public Sub GravaFaltaAluno(faltas As List(Of DTOFaltasAlunoAula), user As String, ip As String, VeSeAlunoJaTemSumario As Boolean)

        For Each falta In faltas
            GravaFaltaOuApagaSemTipoDefinido(falta.ID_FaltaMatricula, falta.Data, falta.HoraInicio, falta.HoraTermo, falta.ID_TipoFalta, falta.ID_LinhaMatricula, falta.FK_MatrizModuloVocacional, user, ip, VeSeAlunoJaTemSumario)
        Next

    End Sub


    ''' <summary>
    ''' Deletes every absence of the given enrolments on a calendar day. Day, month and year are
    ''' compared separately, so the time part of the stored date is ignored.
    ''' </summary>
    Public Sub ApagaFaltasTodoDiaAlunos(pksMatricula As List(Of Integer), data As Date, user As String, ip As String)

        Using dt = SQL.Q(SubsonicProviderHelpers.Basico,
                         DB.Select(DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta & " PK").From(DALENSINOBASICO.MatriculaFaltum.Schema).InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).BuildSqlStatement() &
                        " WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatricula, "") & " AND " &
                        "DAY(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Day AND " &
                        "MONTH(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Month AND " &
                        "YEAR(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Year", Parameter("Day", data.Day), Parameter("Month", data.Month), Parameter("Year", data.Year))
            Dim faltasS As New FaltasEliminaService(user, ip)
            For Each dr As DataRow In dt.Rows
                ' Absences are deleted one by one through FaltasEliminaService rather than in a
                ' single statement.
                faltasS.Delete(dr.Try("PK", 0))
            Next
        End Using

    End Sub
    ''' <summary>
    ''' Apaga as faltas do sumário fornecido temendo em conta o ano de ensino da turma
    ''' </summary>
    Public Sub ApagaFaltaSumario(pkSumario As Integer, user As String, ip As String)
        ' The summary supplies the date, class, discipline, times and turn offer used to find its
        ' absences.
        Dim sumario As New DALENSINOBASICO.ProfessorSumario(pkSumario)
        Dim strSql = DB.Select("" & DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta & " Pk_MatriculaFalta").
            From(DALENSINOBASICO.MatriculaFaltum.Schema).
            InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
        BuildSqlStatement() &
        " WHERE " & "DAY(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Day AND " &
            "MONTH(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Month AND " &
            "YEAR(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Year AND " &
            DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @Fk_Turma"

        Dim TurmaService As New TurmaServiceNovoLayout

        Dim infoAno As Dictionary(Of NivelEnsino, Boolean) = TurmaService.VerificaAnoTurmaPelaTurma(sumario.Fk_Turma)
        ' Pre-school classes delete every absence of the class on that day. Other levels narrow
        ' the match to the summary's discipline and exact start and end times.
        If infoAno(NivelEnsino.Pre) = False Then
            strSql &= " AND " &
            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @Fk_Disciplina AND " &
            DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " = @HoraInicio AND " &
            DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " = @HoraTermo"
            ' The turn-offer filter is added only when the summary has one. Otherwise every turn
            ' of that discipline and slot matches.
            If sumario.Fk_OfertaTurno > 0 Then
                strSql &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = @Fk_OfertaTurno"
            End If
        End If

        Dim faltaS As New FaltasEliminaService(user, ip)
        ' All parameters are always passed, including those that the pre-school query does not
        ' reference.
        Using dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strSql,
                                      Parameter("Day", sumario.DataSumario.Day),
                                      Parameter("Month", sumario.DataSumario.Month),
                                      Parameter("Year", sumario.DataSumario.Year),
                                      Parameter("Fk_Turma", sumario.Fk_Turma),
                                      Parameter("Fk_Disciplina", sumario.Fk_Disciplina),
                                      Parameter("HoraInicio", sumario.HoraInicio),
                                      Parameter("HoraTermo", sumario.HoraTermo),
                                      Parameter("Fk_OfertaTurno", sumario.Fk_OfertaTurno))

            For Each dr As DataRow In dt.Rows
                faltaS.Delete(dr.Try("Pk_MatriculaFalta", 0))
            Next

        End Using

    End Sub

    Public Sub ApagaFaltaSumarioNaoIntegrado(pkSumario As Integer, user As String, ip As String)
        ' Works like ApagaFaltaSumario for a non-integrated summary. The class level decides
        ' whether the start and end times narrow the match, and no discipline or turn filter is
        ' applied.
        Dim sumario As New DALENSINOBASICO.SumariosNaoIntegrado(pkSumario)
        Dim strSql = DB.Select("" & DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta & " Pk_MatriculaFalta").
            From(DALENSINOBASICO.MatriculaFaltum.Schema).
            InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
        BuildSqlStatement() &
        " WHERE " & "DAY(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Day AND " &
            "MONTH(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Month AND " &
            "YEAR(" & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") = @Year AND " &
            DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @Fk_Turma"

        Dim TurmaService As New TurmaServiceNovoLayout

        Dim infoAno As Dictionary(Of NivelEnsino, Boolean) = TurmaService.VerificaAnoTurmaPelaTurma(sumario.Fk_Turma)
        If infoAno(NivelEnsino.Pre) = False Then
            strSql &= " AND " & DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " = @HoraInicio AND " & DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " = @HoraTermo"
        End If

        Dim faltaS As New FaltasEliminaService(user, ip)
        Using dt As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql,
                                      Parameter("Day", sumario.DataSumario.Day),
                                      Parameter("Month", sumario.DataSumario.Month),
                                      Parameter("Year", sumario.DataSumario.Year),
                                      Parameter("Fk_Turma", sumario.Fk_Turma),
                                      Parameter("HoraInicio", sumario.HoraInicio),
                                      Parameter("HoraTermo", sumario.HoraTermo))

            For Each dr As DataRow In dt.Rows
                faltaS.Delete(dr.Try("Pk_MatriculaFalta", 0))
            Next

        End Using

        ' Also removes non-integrated students' absences tied to this summary through
        ' Fk_SumarioSubstituicao, since those are not matched by the regular absence query above.
        Dim faltasNaoIntegrado As InovarDal.DALENSINOBASICO.MatriculaFaltaNaoIntegradoCollection =
            New InovarDal.DALENSINOBASICO.MatriculaFaltaNaoIntegradoCollection().Where(InovarDal.DALENSINOBASICO.MatriculaFaltaNaoIntegrado.Columns.Fk_SumarioSubstituicao, pkSumario).Load()

        For Each falta As InovarDal.DALENSINOBASICO.MatriculaFaltaNaoIntegrado In faltasNaoIntegrado
            faltaS.DeleteNaoIntegrado(falta.Pk_MatriculaFaltaNaoIntegrado)
        Next

    End Sub
#End Region

#Region "Apoio"

    ''' <summary>
    ''' Counts individual-support absences per student and type for one discipline and date range,
    ''' returned as Fk_Aluno, Fk_TipoFalta and nFaltas.
    ''' </summary>
    Public Function DaFaltasAulasApoioIndividual(lpksAlunos As List(Of Integer), pkDisciplina As Integer, dataInicio As Date, dataTermo As Date) As DataTable
        Dim gg As New GLOBAL_.UtilService
        Dim strSql As String = "SELECT " & SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " AS Fk_Aluno, " & SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta & " AS Fk_TipoFalta, COUNT(" &
            SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta & ") AS nFaltas" & " FROM " & DALENSINOBASICO.Tables.SumarioFaltaApoioIndividual & " WHERE " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " IN " & GLOBAL_.UtilService.BuildIN(lpksAlunos, "") & " AND " &
            DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina & " = @pkDisciplina AND " & gg.SQLIsBetweenParam(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.DataFalta, "dataInicio", "dataTermo") &
            " GROUP BY " & SumarioFaltaApoioIndividual.Columns.Fk_Aluno & ", " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_TipoFalta

        Return SQL.Q(SubsonicProviderHelpers.Basico, strSql, Parameter("pkDisciplina", pkDisciplina), Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))

    End Function

#End Region


#Region "Aluno"

    ''' <summary>
    ''' Counts distinct absence days per type for one enrolment, so several absences on one day
    ''' count once. With FDComoFI, type 3 is grouped under type 1. For example, type 1 on two days
    ''' and type 3 on one other day give one row of 3 days for type 1.
    ''' </summary>
    Public Function DaNumeroDiasFaltasPrePriCiclo(pkMatricula As Integer, dataInicio As Date, dataTermo As Date, FDComoFI As Boolean) As DataTable
        If FDComoFI Then
            Return SQL.Q(SubsonicProviderHelpers.Basico,
                         "SELECT COUNT(DISTINCT " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") AS Faltas, " &
                         "CASE WHEN (" & MatriculaFaltum.Columns.Fk_TipoFalta & " = 3) THEN 1 ELSE " & MatriculaFaltum.Columns.Fk_TipoFalta & " END AS Fk_TipoFalta " &
                         "FROM " & DALENSINOBASICO.Tables.MatriculaFaltum & " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " &
                         DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " " &
                         "WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula AND " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo " &
                         "GROUP BY CASE WHEN (" & MatriculaFaltum.Columns.Fk_TipoFalta & " = 3) THEN 1 ELSE " & MatriculaFaltum.Columns.Fk_TipoFalta & " END ",
                                        Parameter("pkMatricula", pkMatricula), Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))
        End If
        Return SQL.Q(SubsonicProviderHelpers.Basico,
                         "SELECT COUNT(DISTINCT " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ") AS Faltas, " & MatriculaFaltum.Columns.Fk_TipoFalta & " AS Fk_TipoFalta " &
                         "FROM " & DALENSINOBASICO.Tables.MatriculaFaltum & " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " &
                         DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " " &
                         "WHERE " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula AND " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo " &
                         "GROUP BY " & MatriculaFaltum.Columns.Fk_TipoFalta, Parameter("pkMatricula", pkMatricula), Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))
    End Function


#End Region

#Region "Turma"

    ''' <summary>
    ''' Returns absence counts for several classes in a date range, grouped by class and type. The
    ''' key is the class id and type id joined as text and then converted to Integer. For example,
    ''' class 12 and type 4 give key 124.
    ''' </summary>
    Public Function DaNumerosFaltaTurmas(dataInicio As Date, dataTermo As Date, pksTurmas As List(Of Integer)) As Dictionary(Of Integer, Integer)

        Dim strSql As String = "SELECT COUNT(*) AS F, " & Matricula.Columns.Fk_Turma & " AS Fk_Turma, " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " AS Fk_TipoFalta " &
            "FROM " & DALENSINOBASICO.Tables.MatriculaFaltum & " JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " &
            DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " &
            DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " " &
            "WHERE " & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(pksTurmas, "") & " AND " & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo " &
            "GROUP BY " & DALENSINOBASICO.Matricula.Columns.Fk_Turma & ", " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta

        Dim gg As New GLOBAL_.UtilService


        Dim dt = SQL.Q(SubsonicProviderHelpers.Basico, strSql, Parameter("dataInicio", dataInicio.Date), Parameter("dataTermo", dataTermo.Date))

        Dim dkReturn As New Dictionary(Of Integer, Integer)

        For Each dr As DataRow In dt.Rows
            dkReturn(dr.Try("Fk_Turma", 0) & dr.Try("Fk_TipoFalta", 0)) = dr.Try("F", 0)
        Next


        Return dkReturn

    End Function
#End Region

    ''' <summary>
    ''' Returns one row per student and discipline for the given classes. FI counts type 1 and 3
    ''' absences, and FT counts all type 1, 3 and 4 absences.
    ''' </summary>
    Public Function DaListaFaltasInjustifucadasETotaisPorAlunosEDisciplinas(pksTurmas As List(Of Integer)) As DataTable

        ' DISTINCT on student, discipline, type, times and date means identical absences on
        ' several enrolment lines count once.
        Dim strSql As String = DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " FK_Aluno",
                                      MatrizCurricular.Columns.Fk_Disciplina & " FK_Disciplina",
                                      MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta",
                                      MatriculaFaltum.Columns.HoraInicio,
                                      MatriculaFaltum.Columns.HoraTermo,
                                      MatriculaFaltum.Columns.DataFalta).From(MatriculaFaltum.Schema).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
        InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement()

        strSql &= " WHERE " & Matricula.Fk_TurmaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(pksTurmas, "") & " AND " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4)"

        Dim Faltas As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strSql, SQL.EmptyParam)

        Dim returnDt As New DataTable

        returnDt.Columns.Add("FK_Aluno", GetType(Integer))
        returnDt.Columns.Add("FK_Disciplina", GetType(Integer))
        returnDt.Columns.Add("FI", GetType(Integer))
        returnDt.Columns.Add("FT", GetType(Integer))

        returnDt.AcceptChanges()

        For Each dr As DataRow In Faltas.Rows
            Dim pkAluno As Integer = dr("Fk_Aluno")
            Dim pkDisciplina As Integer = dr("Fk_Disciplina")
            Dim strFilter As String = "FK_Aluno = " & pkAluno & " AND FK_Disciplina = " & pkDisciplina

            ' The first row seen for a student and discipline computes both counts from every
            ' matching row. Later rows for the same pair are skipped. For example, rows of types
            ' 1, 3 and 4 give FI 2 and FT 3.
            If returnDt.Select(strFilter).Length > 0 Then
                Continue For
            End If

            Dim rows = Faltas.Select(strFilter)
            returnDt.Rows.Add(pkAluno, pkDisciplina, rows.Where(Function(x) x.Try("Fk_TipoFalta", 0).IsIn(1, 3)).Count, rows.Count)
        Next

        returnDt.AcceptChanges()

        Return returnDt

    End Function


    ''' <summary>
    ''' Moves every absence of one turn offer from the old date and times to the new ones, stamping
    ''' the modifier and time. Ids are collected first, and a single UPDATE then rewrites them all.
    ''' </summary>
    Public Sub ActualizaFaltas(horaInicio As String, horaTermo As String, data As Date, pkOfertaTurno As Integer, horaInicioNovo As String, horaTermoNovo As String, dataNova As Date, user As String)

        Dim strSql As String = DB.Select("DISTINCT " & MatriculaFaltum.Columns.Pk_MatriculaFalta & " Pk_MatriculaFalta").
                                                        From(MatriculaFaltum.Schema).
                                                        InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
                                                        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                                        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                                        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement() &
        " WHERE " & OfertaTurno.Columns.Pk_OfertaTurno & " = @pkOfertaTurno AND " & MatriculaFaltum.Columns.DataFalta & " = @data AND " & MatriculaFaltum.Columns.HoraInicio & " = @horaInicio AND " & MatriculaFaltum.Columns.HoraTermo & " = @horaTermo"


        Using dtFaltas As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, strSql, Parameter("pkOfertaTurno", pkOfertaTurno), Parameter("data", data.Date), Parameter("horaInicio", horaInicio), Parameter("horaTermo", horaTermo))

            SQL.X(SubsonicProviderHelpers.Basico,  _
                    " UPDATE " & DALENSINOBASICO.Tables.MatriculaFaltum & " SET " & _
                    DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " = @horaInicioNovo, " & _
                    DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " = @horaTermoNovo, " & _
                    DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " = @dataNova, " & _
                    DALENSINOBASICO.MatriculaFaltum.Columns.ModifiedBy & " = @modifiedBy, " & _
                    DALENSINOBASICO.MatriculaFaltum.Columns.ModifiedOn & " = GETDATE() " & _
                    "WHERE " & DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta & " IN " & GLOBAL_.UtilService.BuildIN(dtFaltas.Distinct("Pk_MatriculaFalta"), ""), _
                    Parameter("horaInicioNovo", horaInicioNovo), _
                    Parameter("horaTermoNovo", horaTermoNovo), _
                    Parameter("dataNova", dataNova.Date), _
                    Parameter("modifiedBy", Left(user, 50)))
        End Using


    End Sub

    ''' <summary>
    ''' Verifica se a matricula está valida na data (ou seja se o aluno já tem faltas marcadas)
    ''' </summary>
    Public Function VerificaFaltaValidaParaAluno(pkMatricula As Integer, data As Date) As Boolean
        ' Decides whether the enrolment may receive an absence on the given date. Situation 4 is
        ' delegated to UtilService's compulsory-schooling age check for the student. Otherwise a
        ' situation date in year 1900 means none is set and gives True. With a real date, the
        ' absence date must be on or before it.
        Dim matricula As New DALENSINOBASICO.Matricula(pkMatricula)
        If matricula.Fk_SituacaoDaMatricula = 4 Then
            Return New GLOBAL_.UtilService().VerificaIdade_EscolaridadeObrigatoria(matricula.Fk_Aluno, data)
        End If
        Dim dataCancelada As Date = matricula.DataSituacaoDaMatricula
        If dataCancelada.Year = 1900 Then
            Return True
        End If
        Return (dataCancelada.Date >= data.Date)
    End Function

#Region "Metodos Auxiliares"

    ''' <summary>
    ''' Overload that takes the check's inputs from an absence record.
    ''' </summary>
    Private Function VerificaSePodeGravarFalta(falta As DALENSINOBASICO.MatriculaFaltum, VeSeAlunoJaTemSumario As Boolean) As Boolean
        Return VerificaSePodeGravarFalta(falta.DataFalta, falta.HoraInicio, falta.Fk_LinhaMatricula, falta.Fk_TipoFalta, VeSeAlunoJaTemSumario)

    End Function
    Private Function VerificaSePodeGravarFalta(dia As Date, horaInicio As String, fkLinhamatricula As Integer, pkTipoFalta As Integer, VeSeAlunoJaTemSumario As Boolean) As Boolean
        ' The enrolment line is loaded only to find its enrolment, which
        ' VerificaSeOAlunoPodeLevarAFaltar needs.
        Dim linhaM As New DALENSINOBASICO.LinhaMatricula(fkLinhamatricula)
        ''  Ou A Falta ja existe OU posso marcar mais faltas OU existe falta, mas que posso marcar + falta
        Return VerificaSeOAlunoPodeLevarAFaltar(linhaM.Fk_Matricula, pkTipoFalta, dia, horaInicio, fkLinhamatricula, VeSeAlunoJaTemSumario)

    End Function

    Sub New()

    End Sub

    ''' <summary>
    ''' Overload with no justification motive, so a saved type 4 absence keeps whatever motive it
    ''' already had.
    ''' </summary>
    Public Function GravaFaltaOuApagaSemTipoDefinido(pkFalta As Integer, data As Date, horaInicio As String, horaTermo As String, pkTipoFalta As Integer, fkLinhaMatricula As Integer, fkMatrizModuloVocacional As Integer, user As String, ip As String, VeSeAlunoJaTemSumario As Boolean) As Integer

        Return GravaFaltaOuApagaSemTipoDefinido(pkFalta, data, horaInicio, horaTermo, pkTipoFalta, fkLinhaMatricula, fkMatrizModuloVocacional, Nothing, user, ip, VeSeAlunoJaTemSumario)
    End Function
    ''' <summary>
    ''' Grava Informação de falta. Se a falta não tiver Tipo de falta definido, então apaga a falta. Devolve pkFalta: 0 -> se esta apagada, pkFalta<>0 -> Caso contrario
    ''' </summary>
    ''' <returns>pkFalta: 0 -> se esta apagada, pkFalta<>0 -> Caso contrario</returns>
    Public Function GravaFaltaOuApagaSemTipoDefinido(pkFalta As Integer, data As Date, horaInicio As String, horaTermo As String, pkTipoFalta As Integer, fkLinhaMatricula As Integer, fkMatrizModuloVocacional As Integer, fkMotivoJustificacaoFalta As Integer?, user As String, ip As String, VeSeAlunoJaTemSumario As Boolean) As Integer

        ' Type 0 deletes the absence and returns 0. With pkFalta also 0, no existing record is
        ' involved.
        If pkTipoFalta = 0 Then
            ApagarFalta(pkFalta, user, ip)
            Return 0
        Else
            ' Only new absences (pkFalta 0) go through the collision check. A refused one returns
            ' 0, leaving the reason in LastError. Updates to existing absences skip the check.
            If pkFalta = 0 AndAlso Not VerificaSePodeGravarFalta(data, horaInicio, fkLinhaMatricula, pkTipoFalta, VeSeAlunoJaTemSumario) Then
                Return pkFalta
            End If

            Dim LogService As New LogService(user, ip)

            Dim falta As New DALENSINOBASICO.MatriculaFaltum(pkFalta)

            ' The existing record is logged before any field changes, so the log holds its old
            ' values.
            If Not falta.IsNew Then
                LogService.SetLog(Of DALENSINOBASICO.MatriculaFaltum)("1D479BD6-C8EF-4147-9F3C-1C3BFD4F3A6E", falta)
            End If
            falta.DataFalta = data
            falta.Fk_LinhaMatricula = fkLinhaMatricula
            falta.Fk_MatrizModuloVocacional = fkMatrizModuloVocacional
            falta.Fk_TipoFalta = pkTipoFalta
            falta.HoraInicio = horaInicio
            falta.HoraTermo = horaTermo

            ' A motive is stored only on justified absences (type 4) when one is given. Other
            ' types never change the motive field.
            If falta.Fk_TipoFalta = 4 AndAlso fkMotivoJustificacaoFalta.HasValue Then
                falta.Fk_MotivoJustificacaoFalta = fkMotivoJustificacaoFalta.Value
            End If

            falta.Save(UtilService.BuildBySubSonic(user, ip, 50))

            ' After Save, the key holds the id given by the database for a new record, or the
            ' unchanged id of an updated one.
            Return falta.Pk_MatriculaFalta
        End If

    End Function

    ''' <summary>
    ''' Same save and delete as GravaFaltaOuApagaSemTipoDefinido, but without the collision check. A
    ''' new absence is saved even if it clashes with existing types in that slot.
    ''' </summary>
    Public Function GravaFaltaOuApagaSemTipoDefinido_SemValidacao(pkFalta As Integer, data As Date, horaInicio As String, horaTermo As String, pkTipoFalta As Integer, fkLinhaMatricula As Integer, fkMatrizModuloVocacional As Integer, fkMotivoJustificacaoFalta As Integer?, user As String, ip As String) As Integer

        If pkTipoFalta = 0 Then
            ApagarFalta(pkFalta, user, ip)
            Return 0
        Else
            Dim LogService As New LogService(user, ip)

            Dim falta As New DALENSINOBASICO.MatriculaFaltum(pkFalta)

            If Not falta.IsNew Then
                LogService.SetLog(Of DALENSINOBASICO.MatriculaFaltum)("1D479BD6-C8EF-4147-9F3C-1C3BFD4F3A6E", falta)
            End If
            falta.DataFalta = data
            falta.Fk_LinhaMatricula = fkLinhaMatricula
            falta.Fk_MatrizModuloVocacional = fkMatrizModuloVocacional
            falta.Fk_TipoFalta = pkTipoFalta
            falta.HoraInicio = horaInicio
            falta.HoraTermo = horaTermo

            If falta.Fk_TipoFalta = 4 AndAlso fkMotivoJustificacaoFalta.HasValue Then
                falta.Fk_MotivoJustificacaoFalta = fkMotivoJustificacaoFalta.Value
            End If

            falta.Save(UtilService.BuildBySubSonic(user, ip, 50))

            Return falta.Pk_MatriculaFalta
        End If

    End Function

    ''' <summary>
    ''' Saves or deletes a non-integrated student's absence, tied to a substitution summary and an
    ''' enrolment instead of an enrolment line. Type 0 deletes through ApagaFaltasNaoIntegrado and
    ''' returns 0.
    ''' </summary>
    Public Function GravaFaltaOuApagaSemTipoDefinidoIntegrado(pkFalta As Integer, data As Date, horaInicio As String, horaTermo As String, pkTipoFalta As Integer, fkMatricula As Integer, user As String, ip As String, idSumario As Integer) As Integer

        If pkTipoFalta = 0 Then
            ApagaFaltasNaoIntegrado(pkFalta, user, ip)
            Return 0
        Else
            Dim LogService As New LogService(user, ip)

            Dim falta As New DALENSINOBASICO.MatriculaFaltaNaoIntegrado(pkFalta)

            If Not falta.IsNew Then
                LogService.SetLog(Of DALENSINOBASICO.MatriculaFaltaNaoIntegrado)("1D479BD6-C8EF-4147-9F3C-1C3BFD4F3A6E", falta)
            End If
            falta.Fk_SumarioSubstituicao = idSumario
            falta.Data = data
            falta.Fk_TipoFalta = pkTipoFalta
            falta.Fk_Matricula = fkMatricula


            falta.Save(UtilService.BuildBySubSonic(user, ip, 50))

            Return falta.Pk_MatriculaFaltaNaoIntegrado
        End If

    End Function
#End Region

    ''' <summary>
    ''' Coloca a falta como estando justificada. Aplicacao escola (appiten.Escola) é para alunos, profissional(appitem.Profissional) para profissionais, etc.
    ''' </summary>
    Public Sub JustificaFalta(idMatricula As Integer, idDisciplina As Integer, dia As Date, horaInicio As String, horaFim As String, app As AppItem, user As String, ip As String, idMotivo As Integer, grupoApoio As String, idAtividadeProf As Integer, idTurma As Integer)
        ' Sends the justification to one routine by app and context. A non-zero activity id uses
        ' the non-teaching activity absence, and a non-empty support group uses the
        ' individual-support absence. Anything else uses the regular lesson absence. App values
        ' other than Escola and Profissional do nothing.
        If app = AppItem.Escola Then
            If idAtividadeProf <> 0 Then
                Dim pkAluno As Integer = New DALENSINOBASICO.Matricula(idMatricula).Fk_Aluno
                Dim pkAtividadeNaoLetiva As Integer = AtividadesNaoLetivasService.GetIdAtividadeNaoLetiva(idAtividadeProf)
                JustificaFaltaAtividade(pkAluno, pkAtividadeNaoLetiva, dia, horaInicio, horaFim, user, ip, idMotivo, AppItem.Escola)
            Else
                If Not String.IsNullOrEmpty(grupoApoio) Then
                    JustificaFaltaApoioRegular(idMatricula, idDisciplina, dia, horaInicio, horaFim, user, ip, idMotivo)
                Else
                    JustificaFaltaRegular(idMatricula, idDisciplina, dia, horaInicio, horaFim, user, ip, idMotivo)
                End If

            End If
        ElseIf app = AppItem.Profissional Then

            If idAtividadeProf <> 0 Then
                ' The Profissional branch loads the enrolment from its own data layer, because its
                ' enrolment ids belong to that layer.
                Dim pkAluno As Integer = New BriteRix.DAL.Matricula(idMatricula).Fk_Aluno
                Dim pkAtividadeNaoLetiva As Integer = AtividadesNaoLetivasService.GetIdAtividadeNaoLetiva(idAtividadeProf)
                JustificaFaltaAtividade(pkAluno, pkAtividadeNaoLetiva, dia, horaInicio, horaFim, user, ip, idMotivo, AppItem.Profissional)
            Else
                If Not String.IsNullOrEmpty(grupoApoio) Then
                    JustificaFaltaApoioProfissional(idMatricula, idDisciplina, dia, horaInicio, horaFim, user, ip, idMotivo)
                Else
                    JustificaFaltaProf(idMatricula, idDisciplina, dia, horaInicio, horaFim, user, ip, idMotivo)
                End If
            End If

        End If

    End Sub

    ''' <remarks>Actualizado 2019/04</remarks>
    Private Sub JustificaFaltaRegular(idMatricula As Integer, idDisciplina As Integer, dia As Date, horaInicio As String, horaFim As String, user As String, ip As String, idMotivo As Integer)
        ' Finds the regular absence by enrolment, discipline, date and exact start and end times.
        ' The query starts from the enrolment line and joins down to the absence.
        Dim strSql As String = DB.Select(MatriculaFaltum.Columns.Pk_MatriculaFalta).
            From(LinhaMatricula.Schema).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(MatriculaFaltum.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).BuildSqlStatement()
        strSql &= " Where " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @idMatricula And " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @idDisciplina And " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " = @dia And " & DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " = @horaInicio And " & DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " = @horaFim"
        ' FirstCell returns 0 when no absence matches the lesson, and nothing is then logged or
        ' saved.
        Dim pkFalta As Integer = SQL.Q(DB_NAME, strSql, Parameter("idMatricula", idMatricula), Parameter("idDisciplina", idDisciplina), Parameter("dia", dia.Date), Parameter("horaInicio", horaInicio), Parameter("horaFim", horaFim)).FirstCell(Of Integer)(0)

        Dim falta As New DALENSINOBASICO.MatriculaFaltum(pkFalta)
        If falta.IsNew Then Return
        Dim LogService As New LogService(user, ip)

        If Not falta.IsNew Then
            LogService.SetLog("e68d2a53-2b93-4f8e-83af-aad5c7b02a1b", "Falta justificada (Pk_MatriculaFalta): " & falta.Pk_MatriculaFalta, Nothing, "")
        End If
        If idMotivo > 0 Then
            falta.Fk_MotivoJustificacaoFalta = idMotivo
        End If
        ' Justifying always sets the type to 4. The motive is only replaced when a positive id is
        ' given, so passing 0 keeps the stored motive.
        falta.Fk_TipoFalta = 4
        falta.Save(Left(user, 255))

    End Sub

    ''' <remarks>Actualizado 2019/04</remarks>
    Private Sub JustificaFaltaApoioRegular(idMatricula As Integer, idDisciplina As Integer, dia As Date, horaInicio As String, horaFim As String, user As String, ip As String, idMotivo As Integer)
        Dim strSql As String
        Dim pkFalta As Integer

        ' Support absences are stored per student rather than per enrolment, so the enrolment is
        ' loaded to get its student.
        Dim pkAluno As Integer = New DALENSINOBASICO.Matricula(idMatricula).Fk_Aluno
        strSql = DB.Select(SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual).From(SumarioFaltaApoioIndividual.Schema).BuildSqlStatement()

        strSql &= " Where " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " = @idAluno And " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina & " = @idDisciplina And " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.DataFalta & " = @dia And " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.HoraInicio & " = @horaInicio And " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.HoraTermo & " = @horaFim"
        pkFalta = SQL.Q(DB_NAME, strSql, Parameter("idAluno", pkAluno), Parameter("idDisciplina", idDisciplina), Parameter("dia", dia.Date), Parameter("horaInicio", horaInicio), Parameter("horaFim", horaFim)).FirstCell(Of Integer)(0)

        Dim falta As New DALENSINOBASICO.SumarioFaltaApoioIndividual(pkFalta)
        If falta.IsNew Then Return
        Dim LogService As New LogService(user, ip)

        If Not falta.IsNew Then
            LogService.SetLog("e68d2a53-2b93-4f8e-83af-aad5c7b02a2b", "Falta justificada (Pk_MatriculaFalta): " & falta.Pk_SumarioFaltaApoioIndividual)
        End If
        If idMotivo > 0 Then
            falta.Fk_MotivoJustificacaoFalta = idMotivo
        End If
        falta.Fk_TipoFalta = 4
        falta.Save(Left(user, 255))

    End Sub

    ''' <remarks>Actualizado 2019/04</remarks>
    Private Sub JustificaFaltaAtividade(idAluno As Integer, idAtividadeNaoLetiva As Integer, dia As Date, horaInicio As String, horaFim As String, user As String, ip As String, idMotivo As Integer, appItem As AppItem)

        ' Finds the non-teaching activity absence by student, activity, date, times and the
        ' application that created the summary. Escola and Profissional records are therefore kept
        ' apart.
        Dim strSql As String = DB.Select(SumariosActividadesNaoLectivasFalta.Columns.Pk_SumariosActividadesNaoLectivasFaltas).
            From(SumariosActividadesNaoLectivasFalta.Schema).
            InnerJoin(SumariosActividadesNaoLectiva.Pk_SumarioActividadeNaoLectivaColumn, SumariosActividadesNaoLectivasFalta.Fk_SumarioActividadeNaoLectivaColumn).
            BuildSqlStatement()

        strSql &= " Where " & SumariosActividadesNaoLectivasFalta.Fk_AlunoColumn.QualifiedName & " = @idAluno And " &
            SumariosActividadesNaoLectivasFalta.Fk_ActividadeNaoLectivaColumn.QualifiedName & " = @idAtividadeNaoLetiva And " &
            SumariosActividadesNaoLectivasFalta.DataColumn.QualifiedName & " = @dia And " &
            SumariosActividadesNaoLectivasFalta.HoraInicioColumn.QualifiedName & " = @horaInicio And " &
            SumariosActividadesNaoLectivasFalta.HoraTermoColumn.QualifiedName & " = @horaFim And " &
            SumariosActividadesNaoLectiva.AplicacaoOrigemColumn.QualifiedName & " = @appOrigem"

        Dim pkFalta As Integer = SQL.Q(DB_NAME, strSql, Parameter("idAluno", idAluno), Parameter("idAtividadeNaoLetiva", idAtividadeNaoLetiva),
                                       Parameter("dia", dia.Date), Parameter("horaInicio", horaInicio), Parameter("horaFim", horaFim), Parameter("appOrigem", CInt(appItem))).FirstCell(Of Integer)(0)

        Dim falta As New DALENSINOBASICO.SumariosActividadesNaoLectivasFalta(pkFalta)
        If falta.IsNew Then Return
        Dim LogService As New LogService(user, ip)

        If Not falta.IsNew Then
            LogService.SetLog("e68d2a53-2b93-4f8e-83af-aad5c7b02a3b", "Falta justificada (Pk_MatriculaFalta): " & falta.Pk_SumariosActividadesNaoLectivasFaltas, Nothing, "")
        End If
        If idMotivo > 0 Then
            falta.Fk_MotivoJustificacaoFalta = idMotivo
        End If
        falta.Fk_TipoFalta = 4
        falta.Save(Left(user, 255))

    End Sub

    ''' <remarks>Actualizado 2019/04</remarks>
    Private Sub JustificaFaltaProf(idMatricula As Integer, idDisciplina As Integer, dia As Date, horaInicio As String, horaFim As String, user As String, ip As String, idMotivo As Integer)
        ' Professional-course absences keep their slot times on a separate per-slot record, so the
        ' query reaches that record and justifies it instead of the day-level absence.
        Dim strSql As String = BriteRix.DAL.DB.Select(BriteRix.DAL.TempoTipoFaltum.Columns.Pk_TempoTipoFalta).
            From(BriteRix.DAL.LinhaMatricula.Schema).
            InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
            InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(BriteRix.DAL.LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn, BriteRix.DAL.LinhaMatricula.Pk_LinhaMatriculaColumn).
            InnerJoin(BriteRix.DAL.TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, BriteRix.DAL.LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).BuildSqlStatement()
        strSql &= " Where " & BriteRix.DAL.LinhaMatricula.Columns.Fk_Matricula & " = @idMatricula And " & BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina & " = @idDisciplina And " & BriteRix.DAL.LinhaMatriculaFaltum.Columns.DataFalta & " = @dia And " & BriteRix.DAL.TempoTipoFaltum.Columns.HoraInicio & " = @horaInicio And " & BriteRix.DAL.TempoTipoFaltum.Columns.HoraTermo & " = @horaFim"
        Dim pkFalta As Integer = SQL.Q(BriteRix.DAL.DB_NAME, strSql, Parameter("idMatricula", idMatricula), Parameter("idDisciplina", idDisciplina), Parameter("dia", dia.Date), Parameter("horaInicio", horaInicio), Parameter("horaFim", horaFim)).FirstCell(Of Integer)(0)
        Dim falta As New BriteRix.DAL.TempoTipoFaltum(pkFalta), LogService As New BriteRix.DAL.LogService
        If falta.IsNew Then Return
        If Not falta.IsNew Then
            LogService.SaveLog("e68d2a53-2b93-4f8e-83af-aad5c7b02a1b", ip, "Falta justificada (Pk_TempoTipoFalta): " & falta.Pk_TempoTipoFalta, "", Nothing, user, 0)
        End If
        falta.Fk_TipoFalta = 4
        If idMotivo > 0 Then
            falta.Fk_MotivoJustificacaoFalta = idMotivo
        End If
        falta.Save(Left(user, 255))

    End Sub

    ''' <remarks>Actualizado 2019/04</remarks>
    Private Sub JustificaFaltaApoioProfissional(idMatricula As Integer, idDisciplina As Integer, dia As Date, horaInicio As String, horaFim As String, user As String, ip As String, idMotivo As Integer)
        Dim strSql As String
        Dim pkFalta As Integer

        Dim pkAluno As Integer = New BriteRix.DAL.Matricula(idMatricula).Fk_Aluno
        ' In the professional support tables the times live on the lesson-slot record, so the slot
        ' is joined to match start and end.
        strSql = DB.Select(BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Pk_SumarioFaltaApoioIndividual).
            From(BriteRix.DAL.SumarioFaltaApoioIndividual.Schema).
            InnerJoin(BriteRix.DAL.SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, BriteRix.DAL.SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn).
            InnerJoin(BriteRix.DAL.AnoLectivoTempoLectivoTurma.Pk_AnoLectivoTempoLectivoColumn, BriteRix.DAL.SumarioApoioIndividual.Fk_TempoLectivoColumn).BuildSqlStatement()

        strSql &= " Where " & BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " = @idAluno And " &
            BriteRix.DAL.SumarioFaltaApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " = @idDisciplina And " &
            BriteRix.DAL.SumarioFaltaApoioIndividual.Columns.DataFalta & " = @dia And " &
            BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.HoraInicio & " = @horaInicio And " &
            BriteRix.DAL.AnoLectivoTempoLectivoTurma.Columns.HoraTermo & " = @horaFim"
        pkFalta = SQL.Q(BriteRix.DAL.DB_NAME, strSql, Parameter("idAluno", pkAluno), Parameter("idDisciplina", idDisciplina), Parameter("dia", dia.Date), Parameter("horaInicio", horaInicio), Parameter("horaFim", horaFim)).FirstCell(Of Integer)(0)

        Dim falta As New BriteRix.DAL.SumarioFaltaApoioIndividual(pkFalta)
        If falta.IsNew Then Return
        Dim LogService As New LogService(user, ip)

        If Not falta.IsNew Then
            LogService.SetLog("e68d2a53-2b93-4f8e-83af-aad5c7b02a2b", "Falta justificada (Pk_MatriculaFalta): " & falta.Pk_SumarioFaltaApoioIndividual)
        End If
        If idMotivo > 0 Then
            falta.Fk_MotivoJustificacaoFalta = idMotivo
        End If
        falta.Fk_TipoFalta = 4
        falta.Save(Left(user, 255))

    End Sub

#Region "SMS"

    ''' <summary>
    ''' Texts each listed student's guardian about an absence in the given summary. It returns one
    ''' status line per student and records each outcome against the summary.
    ''' </summary>
    Public Function EnviarSMSFaltasAlunos(FKSumario As Integer, LAlunos As List(Of DTOAlunoFaltas), FKProfessor As Integer, FKUtilizador As Integer, NomeTipoUtilizador As String, EnderecoIP As String) As List(Of String)
        Dim LMsgs As New List(Of String)

        Dim SMSS As New TalroZo.GLOBAL_.UtilService
        Dim professor As New DALIDENT.Professor(FKProfessor)
        Dim contribuinteP As Integer = 0
        ' The teacher's tax number is passed to the SMS service as an integer. It stays 0 when
        ' missing or not numeric.
        If Not (professor.NumeroContribuinte.NullOrEmpty) Then
            If IsNumeric(professor.NumeroContribuinte) Then
                contribuinteP = CInt(professor.NumeroContribuinte)
            End If
        End If
        Dim sumario As New DALENSINOBASICO.ProfessorSumario(FKSumario)
        Dim dataS As String = sumario.DataSumario.To_ddmmyyyy_ZeroPadded & " " & sumario.HoraInicio & "-" & sumario.HoraTermo

        ' Loads student, turn offer, discipline abbreviation, guardian, class and enrolment for
        ' the listed students, so each message can show the discipline and reach a guardian.
        Dim strSql = "SELECT DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ", " & DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & ", " &
            DALENSINOBASICO.Disciplina.SiglaColumn.QualifiedName & ", " & DALENSINOBASICO.Matricula.Fk_EncarregadoEducacaoColumn.QualifiedName & ", "
        strSql &= DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & ", " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " "
        strSql &= "FROM " & DALENSINOBASICO.Tables.LinhaMatricula & " INNER JOIN "
        strSql &= DALENSINOBASICO.Tables.Matricula & " ON " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " INNER JOIN "
        strSql &= DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " INNER JOIN "
        strSql &= DALENSINOBASICO.Tables.MatrizCurricular & " ON " & DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " INNER JOIN "
        strSql &= DALENSINOBASICO.Tables.Disciplina & " ON " & DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn.QualifiedName & " INNER JOIN "
        strSql &= DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " AND "
        strSql &= DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " "
        strSql &= "WHERE (" & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(LAlunos.Select(Function(x) x.FK_LinhaMatricula).ToList(), "") & ")" _
               & " AND ((" & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(LAlunos.Select(Function(x) x.FK_Matricula).ToList(), "") & "))  "

        Dim dtAlunos As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql, SQL.EmptyParam)

        ' If no student rows come back, an empty list is returned and nothing is recorded.
        If dtAlunos.Rows.Count = 0 Then
            Return LMsgs
        End If

        ' Guardians and student names are fetched in one query each before the loop, rather than
        ' once per student.
        strSql = "SELECT " & DALIDENT.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & ", " & DALIDENT.EncarregadoEducacao.TelemovelColumn.QualifiedName & ", " & DALIDENT.EncarregadoEducacao.NomeColumn.QualifiedName & " "
        strSql &= "FROM " & DALIDENT.Tables.EncarregadoEducacao & " "
        strSql &= "WHERE (" & DALIDENT.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(dtAlunos.ColumnAsList("FK_EncarregadoEducacao"), "") & ")"

        Dim dtEE As DataTable = SQL.Q(DALIDENT.DB_NAME, strSql, SQL.EmptyParam)

        strSql = "SELECT " & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & ", " & DALIDENT.IdentAluno.NomeColumn.QualifiedName & " "
        strSql &= "FROM " & DALIDENT.Tables.IdentAluno & " "
        strSql &= "WHERE (" & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LAlunos.Select(Function(x) x.FK_Aluno).ToList(), "") & ")"

        Dim dtAL As DataTable = SQL.Q(DALIDENT.DB_NAME, strSql, SQL.EmptyParam)

        Dim SMSService As New TalroZo.SMSs.SMSService

        For Each DTOAlunoFaltas As DTOAlunoFaltas In LAlunos

            Dim DRAluno() As DataRow = dtAlunos.Select("Fk_OfertaTurno = " & DTOAlunoFaltas.FK_LinhaMatricula & " AND FK_Aluno = " & DTOAlunoFaltas.FK_Aluno & " AND Pk_Matricula = " & DTOAlunoFaltas.FK_Matricula & "")

            ' A student with no matching row is reported and recorded with message id 0, and no
            ' SMS is sent.
            If DRAluno Is Nothing OrElse DRAluno.Count = 0 Then
                LMsgs.Add(DTOAlunoFaltas.Processo & " - Sem registo de aluno!")
                SMSService.SaveSumarioSMSEnviado(FKSumario, 0, AppItem.Escola, DTOAlunoFaltas.Processo & " - Sem registo de aluno!", NomeTipoUtilizador, EnderecoIP)
                Continue For

            End If

            Dim PK_EncarregadoEducacao As Integer = DRAluno(0).Try("FK_EncarregadoEducacao", 0)

            Dim DREE() As DataRow = dtEE.Select("PK_EncarregadoEducacao  = " & PK_EncarregadoEducacao & "")

            If DREE Is Nothing OrElse DREE.Count = 0 Then
                LMsgs.Add(DTOAlunoFaltas.Processo & " - Sem registo de EE!")
                SMSService.SaveSumarioSMSEnviado(FKSumario, 0, AppItem.Escola, DTOAlunoFaltas.Processo & " - Sem registo de EE!", NomeTipoUtilizador, EnderecoIP)
                Continue For
            End If


            ' Spaces are stripped before checking the length, so a number written with spaces
            ' still passes if nine digits remain. Any other length is reported and recorded
            ' without sending.
            Dim Telmovel As String = Trim(Replace(DREE(0).Try("Telemovel", ""), " ", ""))
            Dim NomeEE As String = DREE(0).Try("Nome", "")

            If Telmovel.Length <> 9 Then
                LMsgs.Add(DTOAlunoFaltas.Processo & " - Telemóvel do EE inválido" & " (" & Telmovel & ")")
                SMSService.SaveSumarioSMSEnviado(FKSumario, 0, AppItem.Escola, DTOAlunoFaltas.Processo & " - Telemóvel do EE inválido" & "" & " (" & Telmovel & ")", NomeTipoUtilizador, EnderecoIP)
                Continue For
            End If

            Dim DRAL() As DataRow = dtAL.Select("PK_IdentAluno = " & DTOAlunoFaltas.FK_Aluno & "")

            Dim NomeAluno As String = If(DRAL IsNot Nothing AndAlso DRAL.Count > 0, DRAL(0).Try("Nome", ""), "")


            Dim Msg As String = "O seu educando proc. " & DTOAlunoFaltas.Processo & " teve falta: " & dataS & " > " & DRAluno(0).Try("Sigla", "") & " (" & DTOAlunoFaltas.AbreviaturaSituacaoDisciplina & ")"


            ' Item1 reports success, Item2 is the id stored with the summary record, and Item3
            ' carries the failure text shown to the user.
            Dim TSSMS As Tuple(Of Boolean, Integer, String) = SMSService.EnviaSMS("INOVAR-ALUNOS-Regular", DTOAlunoFaltas.FK_Aluno, NomeAluno, PK_EncarregadoEducacao, DRAluno(0).Try("FK_Turma", 0), contribuinteP, FKProfessor, Telmovel, NomeEE, Msg, New List(Of String), FKUtilizador, NomeTipoUtilizador, EnderecoIP)
            Dim M As String = ""

            If TSSMS.Item1 = False Then
                M = DTOAlunoFaltas.Processo & " - Falhou envio" & vbNewLine & TSSMS.Item3
            Else
                M = DTOAlunoFaltas.Processo & " - SMS enviado"
            End If

            LMsgs.Add(M)

            SMSService.SaveSumarioSMSEnviado(FKSumario, TSSMS.Item2, AppItem.Escola, M, NomeTipoUtilizador, EnderecoIP)

        Next

        Return LMsgs

    End Function

#End Region

    ''' <summary>
    ''' For one class and day, maps each student with more than one absence row to the enrolment
    ''' lines of those absences. Key 0 always maps to {0}.
    ''' </summary>
    Public Function GetLinhasMatriculasComFaltasTodasDisciplinas(FKTurma As Integer, data As Date) As Dictionary(Of Integer, List(Of Integer))

        Dim dicionario As New Dictionary(Of Integer, List(Of Integer))

        dicionario.Add(0, {0}.ToList)

        Dim strSql As String = "SELECT " & DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & ", " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " "
        strSql &= "FROM " & DALENSINOBASICO.Tables.MatriculaFaltum & " INNER JOIN "
        strSql &= DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " INNER JOIN "
        strSql &= DALENSINOBASICO.Tables.Matricula & " ON " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " "
        strSql &= "WHERE (" & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @FKTurma)" _
               & " AND " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " = @data "

        Dim dtFaltas As DataTable = SQL.Q(DALENSINOBASICO.DB_NAME, strSql, Parameter("FKTurma", FKTurma), Parameter("data", data.Date))

        If dtFaltas.Rows.Count = 0 Then Return dicionario

        Dim ListaAlunos As List(Of Integer) = dtFaltas.Distinct("FK_Aluno").ToList

        For Each IDAluno As Integer In ListaAlunos

            Dim DRFalta() As DataRow = dtFaltas.Select("FK_Aluno = " & IDAluno & "")

            If DRFalta IsNot Nothing AndAlso DRFalta.Count > 1 Then
                Dim listaTemp As New List(Of Integer)

                For Each Falta As DataRow In DRFalta
                    listaTemp.Add(Falta.Try("FK_LinhaMatricula", 0))
                Next

                If Not dicionario.ContainsKey(IDAluno) Then dicionario.Add(IDAluno, listaTemp)
            End If

        Next

        Return dicionario

    End Function

End Class
End Namespace
