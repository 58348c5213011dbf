' Professor-related reads and writes for a school management system. The reads resolve a
' professor's short name, e-mail and class lists for several roles (coordinator, class director,
' course director) and the joint classes they teach. The writes create lesson summaries with their
' punctuality records, update those records, and log a behaviour note sent by e-mail to the
' student's guardian. `GravaSumarioParaPontuacao` returns the new summary ids that
' `GravaSumarioParaPontualidade` and `GravaGUIDParaSumario` later update. Every write truncates
' the user name to 50 characters before saving.
Imports InovarDal
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports System.Web

Namespace EnsinoBasico
Partial Public Class ProfessorService

#Region " PROFESSOR "
    ''' <summary>
    ''' Returns the stored short name, or "" when no professor matches. When the short name is blank
    ''' and generation is allowed, it builds one from the full name with DaPrimeiroUltimoNome. The
    ''' generated value is only returned and is never saved to the professor row.
    ''' </summary>
    Public Function DaNomeReduzidoProfessorOuGera(pkprofessor As Integer, Optional GeraSeNaoTiverNomeReduzido As Boolean = True) As String
        Dim dt As DataTable = DALIDENT.DB.Select(DALIDENT.Professor.Columns.NomeReduzido, DALIDENT.Professor.Columns.Nome).From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Pk_Professor).IsEqualTo(pkprofessor).ExecuteDataSet().Tables(0)
        If dt.Rows.Count = 0 Then Return ""
        Dim nomeReduzido As String = dt.Rows(0).Try(Of String)(DALIDENT.Professor.Columns.NomeReduzido, "")
        If String.IsNullOrWhiteSpace(nomeReduzido) AndAlso GeraSeNaoTiverNomeReduzido Then
            Dim us As New TalroZo.GLOBAL_.UtilService
            nomeReduzido = us.DaPrimeiroUltimoNome(dt.Rows(0).Try(Of String)(DALIDENT.Professor.Columns.Nome, ""))
        End If
        Return nomeReduzido
    End Function

    ''' <summary>
    ''' First gets the schools or school groups the professor coordinates in that year. It then
    ''' collects the distinct professors who hold an offering in any class of those schools.
    ''' </summary>
    Public Function DaListaPKProfessoresParaCoordenador(pkProfessor As Integer, anoLectivo As Integer) As List(Of Integer)

        Dim lstPKsEscolasAgrupamentos As List(Of Integer) = New GLOBAL_.EscolaService().DaPKsEscolasAgrupamentosDoCoordenador(pkProfessor, anoLectivo)

        ' The chain runs OfertaProfessor to OfertaTurno to OfertaCurricular to Turma, so a
        ' professor is listed only when their offering reaches a class with a matching year and
        ' school. The column is aliased "PK" so Distinct can find it by that name.
        Using dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " PK").From(DALENSINOBASICO.OfertaProfessor.Schema).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(lstPKsEscolasAgrupamentos).ExecuteDataSet.Tables(0)
            Return dt.Distinct("PK")
        End Using

    End Function
    Public Function DaListaPKTurmasProfDT(pkProfessor As Integer, anoLectivo As Integer) As List(Of Integer)

        ' A zero id is treated as no professor, and an empty list is returned without a query.
        If (pkProfessor = 0) Then
            Return New List(Of Integer)()
        End If

        ' AndExpression groups the director and sub-director tests, so the year filter applies to
        ' both. A class is returned when the professor holds either role in it.
        Using dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma & " PK").From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).AndExpression(DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(pkProfessor).Or(DALENSINOBASICO.Turma.Columns.Fk_ProfessorSubDirectorTurma).IsEqualTo(pkProfessor).ExecuteDataSet.Tables(0)
            Return dt.Distinct("PK")
        End Using

    End Function
    ''' <summary>
    ''' Lists the classes in that year whose course has this professor as course director. The path
    ''' is Curso to MatrizCurricular to OfertaCurricular to Turma.
    ''' </summary>
    Public Function DaListaPKTurmasProfDC(pkProfessor As Integer, anoLectivo As Integer) As IEnumerable(Of Integer)
        If (pkProfessor = 0) Then
            Return New List(Of Integer)()
        End If

        Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma).From(DALENSINOBASICO.Curso.Schema).InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).Where(DALENSINOBASICO.Curso.Columns.Fk_ProfessorDirectorCurso).IsEqualTo(pkProfessor).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)
        ' The query already selects DISTINCT. This check only returns a fresh empty list when
        ' nothing matched.
        If dt.Rows.Count = 0 Then
            Return New List(Of Integer)()
        End If
        Return dt.Distinct(DALENSINOBASICO.Turma.Columns.Pk_Turma)
    End Function

    ''' <summary>
    ''' Builds one entry per joint-class row for the professor's active offerings in the year. Each
    ''' entry carries the class label and a display name for the subject.
    ''' </summary>
    Public Function DaAulasConjuntasIDProfessor(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTODisciplinaConjunta)
        Dim lst As New List(Of DTODisciplinaConjunta)

        ' The inner join on GrupoAulasConjunta limits results to offerings that belong to a
        ' joint-class group. Rows come sorted by subject name, shift number, then group, and the
        ' list keeps that order.
        Using dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                                          DALENSINOBASICO.OfertaTurno.Columns.Numero & " Numero",
                                          DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                          DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                                          DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma",
                                          DALENSINOBASICO.Turma.Columns.Designacao & " Designacao",
                                          DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano",
                                          DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                          DALENSINOBASICO.GrupoAulasConjunta.Columns.Grupo & " Grupo").From(DALENSINOBASICO.OfertaProfessor.Schema).InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).InnerJoin(DALENSINOBASICO.GrupoAulasConjunta.Fk_OfertaProfessorColumn, DALENSINOBASICO.OfertaProfessor.Pk_OfertaProfessorColumn).Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0).OrderAsc(DALENSINOBASICO.Disciplina.Columns.NomeExtenso).OrderAsc(DALENSINOBASICO.OfertaTurno.Columns.Numero).OrderAsc(DALENSINOBASICO.GrupoAulasConjunta.Columns.Grupo).ExecuteDataSet.Tables(0)
            ' Both lookup tables are filled once from the distinct ids in the result, so the loop
            ' reads names from memory instead of querying per row.
            Dim hashAnoEscolar As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dt.Distinct("Fk_Ano"))
            Dim hash As Dictionary(Of Integer, DALMISI.GrupoOpcaoDisciplinar) = UtilService.HashGrupoOpcaoDisciplinar(dt.Distinct("Fk_GrupoOpcaoDisciplinar"))
            Dim serTurma As New TurmaService
            For Each dr As DataRow In dt.Rows
                Dim anoEscolar As DALIDENT.NomeAnoEscolar = hashAnoEscolar(dr.Try(Of Integer)("Fk_Ano", 0))
                Dim NomeExtenso As String = CStr(dr.Item("NomeExtenso"))
                ' The option group's abbreviation is appended in parentheses when it is not empty.
                ' A shift suffix follows when the offering has shifts. For example, "Inglês" with
                ' abbreviation "A" and shift 2 becomes "Inglês (A) (T2)".
                Dim grupoOpcao As String = hash(dr.Try(Of Integer)("Fk_GrupoOpcaoDisciplinar", 0)).Abreviatura
                If grupoOpcao <> "" Then
                    NomeExtenso = NomeExtenso & " (" & grupoOpcao & ")"
                End If
                If serTurma.VerificaDisciplinaTemTurno(dr.Try(Of Integer)("Pk_OfertaTurno", 0)) Then
                    NomeExtenso = NomeExtenso & " (T" & dr.Try("Numero") & ")"
                End If
                ' The class label is the year's short name plus the class designation in
                ' parentheses.
                lst.Add(New DTODisciplinaConjunta(dr.Try(Of Integer)("Fk_Ano", 0), dr.Try(Of Integer)("Pk_Turma", 0),
                                                  anoEscolar.NomeAbreviadoParaTurma & " (" & dr.Try("Designacao") & ")",
                                                  dr.Try(Of Integer)("Pk_Disciplina", 0), dr.Try(Of Integer)("PK_OfertaTurno", 0),
                                                  dr.Try(Of Integer)("FK_GrupoOpcaoDisciplinar", 0), NomeExtenso, dr.Try("Grupo")))
            Next
        End Using
        Return lst
    End Function

    ''' <summary>
    ''' Returns the summaries the professor recorded on that day whose stored interval covers the
    ''' requested one. The stored start must be at or before horainicio, and the stored end at or
    ''' after horatermo. For example, a summary from 08:30 to 10:00 matches a request for 09:00 to
    ''' 09:45.
    ''' </summary>
    Public Function GetSumariosIdDoProfEMomento(pkProfessor As Integer, data As Date, horainicio As String, horatermo As String) As List(Of SumarioDoMomento)
        Using dt As DataTable = Q(BdItem.GalmelioSql, DALENSINOBASICO.DB.Select(DALENSINOBASICO.ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & " SumarioId", DALENSINOBASICO.ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " OfertaTurnoId").From(DALENSINOBASICO.ProfessorSumario.Schema).BuildSqlStatement &
                                  " WHERE " & DALENSINOBASICO.ProfessorSumario.DataSumarioColumn.QualifiedName & " = @data  AND " & DALENSINOBASICO.ProfessorSumario.HoraInicioColumn.QualifiedName & " <= @horainicio  AND " & DALENSINOBASICO.ProfessorSumario.HoraTermoColumn.QualifiedName & " >= @horatermo  AND " & DALENSINOBASICO.ProfessorSumario.Fk_ProfessorColumn.QualifiedName & " = @pkProfessor ",
                                  Parameter("data", data.Date),
                                  Parameter("horainicio", horainicio),
                                  Parameter("horatermo", horatermo),
                                  Parameter("pkProfessor", pkProfessor)
                                  )
            Return dt.ToTypedList(Of SumarioDoMomento)
        End Using
    End Function

    ''' <summary>
    ''' Changes the punctuality type of an existing record, found by summary id. Nothing is created
    ''' when no record exists. A record whose type is already 3 keeps its values.
    ''' </summary>
    Public Sub AtulizaTipoPontualidade(idSumario As Integer, tipo As Integer, user As String, PontualidadePeloDiretorCiclo As Boolean)
        Dim CtxsumularioesPont As New DALENSINOBASICO.ProfessorSumarioPontualidade(DALENSINOBASICO.ProfessorSumarioPontualidade.Columns.Fk_ProfessorSumario, idSumario)
        If CtxsumularioesPont.IsNew Then
            Exit Sub
        End If
        If CtxsumularioesPont.Fk_TipoPontualidadeSumario = 3 Then
            Exit Sub
        End If
        CtxsumularioesPont.Fk_TipoPontualidadeSumario = tipo
        CtxsumularioesPont.PontualidadePeloDiretorCiclo = PontualidadePeloDiretorCiclo
        CtxsumularioesPont.Save(Left(user, 50))
    End Sub

#End Region

    ''' <summary>
    ''' Creates one summary per detail of the time block, each with a linked signature and
    ''' punctuality record. It returns the new summary ids in the same order as the details.
    ''' </summary>
    Public Function GravaSumarioParaPontuacao(pkProfessor As Integer, tempo As DTOBlocoHorario,
                                              user As String, PontualidadePeloDiretorCiclo As Boolean) As List(Of Integer)
        Dim lst As New List(Of Integer)
        Dim AulaConjunta As String = ""
        ' A block with several details is a joint class. All its summaries share one new GUID in
        ' SumarioAulasConjuntas, and a single detail leaves that field as "".
        If tempo.Detalhes.Count > 1 Then
            AulaConjunta = Guid.NewGuid().ToString()
        End If
        Dim ser As New ProfessorServiceNovoLayout
        For Each det As DTOBlocoHorarioDetalhe In tempo.Detalhes
            Dim ctxSumario As New DALENSINOBASICO.ProfessorSumario With {.Fk_Professor = pkProfessor, .Fk_Disciplina = det.PK_Disciplina,
                                             .Fk_OfertaTurno = det.PK_OfertaTurno, .Fk_Turma = det.PK_Turma,
                                             .DataSumario = tempo.Data,
                                             .DataGravacao = Now, .HoraInicio = tempo.HoraInicio,
                                             .HoraTermo = tempo.HoraTermo, .DescricaoSumario = ".",
                                             .Fk_DisciplinaQueFoiSubstituida = 0,
                                             .Fk_OfertaTurnoDiscSubstituida = 0, .Fk_ProfessorQueFoiSubstituido = 0,
                                             .MateriaDaDisciplina = True,
                                             .SumarioAulasConjuntas = AulaConjunta, .NumeroSumario = 0}
            ' Saving first assigns Pk_ProfessorSumario. The signature call and the punctuality
            ' record both read that key, so this step must come before them.
            ctxSumario.Save(Left(user, 50))
            ser.GravaAssinaturasProfsDosSumarios(ctxSumario.Pk_ProfessorSumario, ctxSumario.Fk_Professor, user, "")

            Dim CtxsumularioesPont As New DALENSINOBASICO.ProfessorSumarioPontualidade()
            CtxsumularioesPont.Fk_ProfessorSumario = ctxSumario.Pk_ProfessorSumario
            CtxsumularioesPont.Fk_TipoPontualidadeSumario = det.FK_TipoPontualidadeSumario
            CtxsumularioesPont.HoraInicio = tempo.HoraInicio
            ' The punctuality record ends at the detail's stipulated end time, while the summary
            ' ends at the block's end time.
            CtxsumularioesPont.HoraTermo = det.HoraTermoEstipulada
            CtxsumularioesPont.PontualidadePeloDiretorCiclo = PontualidadePeloDiretorCiclo
            CtxsumularioesPont.Save(Left(user, 50))

            lst.Add(ctxSumario.Pk_ProfessorSumario)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Works like an upsert keyed by summary id. An existing punctuality record is loaded and
    ''' overwritten; otherwise a new one is filled in and saved.
    ''' </summary>
    Public Sub GravaPontualidadeNoSumario(sumarioId As Integer, pontualidadeId As Integer, horaInicio As String, horaTermo As String,
                                          user As String, ip As String, PontualidadePeloDiretorCiclo As Boolean)

        Dim pontualidade As New DALENSINOBASICO.ProfessorSumarioPontualidade(DALENSINOBASICO.ProfessorSumarioPontualidade.Columns.Fk_ProfessorSumario, sumarioId)
        ' Setting the summary key here links a newly created record, which the lookup constructor
        ' does not do.
        pontualidade.Fk_ProfessorSumario = sumarioId
        pontualidade.Fk_TipoPontualidadeSumario = pontualidadeId
        pontualidade.HoraInicio = horaInicio
        pontualidade.HoraTermo = horaTermo
        pontualidade.PontualidadePeloDiretorCiclo = PontualidadePeloDiretorCiclo
        ' The audit name is built from the user and ip with a limit of 50 instead of Left.
        pontualidade.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Writes the same description text to every summary in the list, for example the ids returned
    ''' by GravaSumarioParaPontuacao. Each summary is loaded and saved on its own, with no shared
    ''' transaction.
    ''' </summary>
    Public Sub GravaSumarioParaPontualidade(pksSumarios As List(Of Integer), sumario As String, user As String)
        For Each s As Integer In pksSumarios
            Dim ctxSumario As New DALENSINOBASICO.ProfessorSumario(s)
            ctxSumario.DescricaoSumario = sumario
            ctxSumario.Save(Left(user, 50))
        Next
    End Sub

    ''' <summary>
    ''' Sets the joint-class key of each summary, where the dictionary key is the summary id and the
    ''' value the key text. Summaries given the same value are grouped as one joint class.
    ''' </summary>
    Public Sub GravaGUIDParaSumario(sumarios As Dictionary(Of Integer, String), user As String)
        For Each keyPair As KeyValuePair(Of Integer, String) In sumarios
            Dim ctxSumario As New DALENSINOBASICO.ProfessorSumario(keyPair.Key)
            ctxSumario.SumarioAulasConjuntas = keyPair.Value
            ctxSumario.Save(Left(user, 50))
        Next
    End Sub

#Region " Comportamento Aluno "

    ''' <summary>
    ''' Reads the professor's e-mail as a scalar from the identity database.
    ''' </summary>
    Public Function DaEmailDoProfessor(pkprofessor As Integer) As String
        Return DALIDENT.DB.Select(DALIDENT.Professor.Columns.Email).From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Pk_Professor).IsEqualTo(pkprofessor).ExecuteScalar(Of String)()
    End Function

    ''' <summary>
    ''' Records a behaviour note in the class director's register and links the behaviour entry to
    ''' it. The register entry's recipients get the guardian's e-mail merged in.
    ''' </summary>
    Public Sub RegistarComportamentoEnviadoPorEmailParaEncEdc(idRegistoDT As Integer, idComportamento As Integer, user As String, ip As String)
        Dim daLogServi As New LogService(user, ip)
        Dim serviEncsEduc As New MatriculaService

        Dim CtxRegistoDT As New DALIDENT.RegistoDirectorTurma(idRegistoDT)
        Dim ctxComportamento As New DALIDENT.MatriculaComportamentoAluno(idComportamento)

        ' The log call runs before any field of the register entry is changed.
        daLogServi.SetLog("475B7C9E-F5CA-4B3B-9CFF-7D4E28C8E177", CtxRegistoDT)
        CtxRegistoDT.Data = Now.Date
        ' The register type is set to the fixed value 4, and the text is "Comportamento : "
        ' followed by the behaviour.
        CtxRegistoDT.Fk_TipoRegisto = 4
        CtxRegistoDT.Fk_Matricula = ctxComportamento.Fk_Matricula
        CtxRegistoDT.Registo = "Comportamento : " & ctxComportamento.Comportamento
        CtxRegistoDT.AppItem = ctxComportamento.AplicacaoOrigem
        Dim listaDest As New List(Of String)
        ' The guardian's e-mail and the current recipients string are merged. Empty entries are
        ' dropped and exact duplicates removed before joining with ", ". The existing string
        ' counts as one item, so "a@x, b@y" plus guardian "a@x" gives "a@x, a@x, b@y".
        listaDest.Add(serviEncsEduc.DaDadosEncarregadoEducacaoPelaMatricula(ctxComportamento.Fk_Matricula).Email)
        listaDest.Add(CtxRegistoDT.Destinatarios)
        listaDest.RemoveAll(Function(x) x.NullOrEmpty())
        CtxRegistoDT.Destinatarios = String.Join(", ", listaDest.Distinct)

        ' The register entry must be saved first, because its new primary key is then stored on
        ' the behaviour entry.
        CtxRegistoDT.Save(UtilService.BuildBySubSonic(user, ip, 50))
        ctxComportamento.Fk_RegistoDirectorTurma = CtxRegistoDT.Pk_RegistoDirectorTurma
        ctxComportamento.Save(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' Returns the register entry's recipients, with a missing value returned as "".
    ''' </summary>
    Public Function ListarDestinatariosDoRegistoDT(registoId As Integer) As String
        Dim ctxRegistoDt As New GalmelioDal.DALIDENT.RegistoDirectorTurma(registoId)
        If ctxRegistoDt.Destinatarios Is Nothing Then
            Return ""
        End If
        Return ctxRegistoDt.Destinatarios
    End Function

#End Region

    ''' <summary>
    ''' Marked obsolete with the error flag, so any call to this overload fails to compile.
    ''' </summary>
    <Obsolete("Usar Get_DatasETemposOcupadosNosCargosProfessorDentroDoIntervalo", True)>
    Public Function Get_DatasETemposOcupadosNosCargosDentroDoIntervalo(de As DateTime, ate As DateTime, pkActividadeNaoLectiva As Integer, pkProfessor As Integer, pkTurma As Integer) As List(Of DateTime)
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists the date-and-time moments already taken by summaries of one non-teaching activity for
    ''' a professor and class inside the date range. Each distinct date and start-hour pair becomes
    ''' one DateTime.
    ''' </summary>
    Public Function Get_DatasETemposOcupadosNosCargosProfessorDentroDoIntervalo(de As DateTime, ate As DateTime, pkProfessorActividadeNaoLectiva As Integer,
                                                                       pkProfessor As Integer, pkTurma As Integer) As List(Of DateTime)

        Dim lst As New List(Of DateTime)
        Dim us As New GLOBAL_.UtilService
        ' Both range ends are reduced to their date part before being bound to @de and @ate in the
        ' SQLIsBetweenParam condition.
        Using dt As DataTable = Q(BdItem.GalmelioSql, DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.DataSumario & " DataSumario",
                                                                    DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.HoraInicio & " HoraInicio").From(DALENSINOBASICO.SumariosActividadesNaoLectiva.Schema).BuildSqlStatement &
                                                 " WHERE " & us.SQLIsBetweenParam(DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.DataSumario, "de", "ate") &
                                                 " AND " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New & " = @pkProfessorActividadeNaoLectiva " &
                                                 " AND " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_Professor & " = @pkProfessor " &
                                                 " AND " & DALENSINOBASICO.SumariosActividadesNaoLectiva.Columns.Fk_Turma & " = @pkTurma ",
                                                    Parameter("de", de.Date),
                                                    Parameter("ate", ate.Date),
                                                    Parameter("pkProfessorActividadeNaoLectiva", pkProfessorActividadeNaoLectiva),
                                                    Parameter("pkProfessor", pkProfessor),
                                                    Parameter("pkTurma", pkTurma))
            For Each dr As DataRow In dt.Rows
                ' A missing date becomes Date.MinValue, and AddTime then adds the start hour text
                ' to it.
                Dim data As Date = dr.Try("DataSumario", Date.MinValue)
                Dim hora As String = dr.Try("HoraInicio", "")
                lst.Add(data.AddTime(hora))
            Next
        End Using

        Return lst
    End Function

    ''' <summary>
    ''' Builds a per-class map by calling the single-class overload once for each id. A repeated
    ''' class id replaces the earlier entry, and an empty sequence gives an empty map.
    ''' </summary>
    Public Function Get_CelulasOcupadosDentroDoIntervalo(de As DateTime, ate As DateTime, fksTurma As IEnumerable(Of Integer),
                                                         ignoraTurnos As Boolean) As Dictionary(Of Integer, List(Of DTOProfessorDisciplinaCelulaHorario))

        Dim hash As New Dictionary(Of Integer, List(Of DTOProfessorDisciplinaCelulaHorario))
        For Each fkTurma As Integer In fksTurma
            hash(fkTurma) = Get_CelulasOcupadosDentroDoIntervalo(de, ate, fkTurma, ignoraTurnos)
        Next
        Return hash
    End Function

End Class
End Namespace
