' Exposes teaching-summary (sumário) operations for both the Regular and Profissional subsystems
' behind one service. Each call goes to the subsystem chosen by an AppItem or id, or to every
' subsystem that SubSistema reports as present. Missing-summary events from both sides are merged
' into the shared EventoEmFalta shape. Summaries offered for copying are read from the matching
' database, labelled, flagged for resources and deduplicated by text. SendEmailsFaltas_EE reads a
' day's absences from each subsystem, keeps classes allowed by EmailFaltas_GetTurmasEnviar,
' buffers one EmailsFaltas_EE per absence, then sends and records one email per student.
Imports MilaLia
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace GLOBAL_

Partial Public Class SumariosService


    ''' <summary>
    ''' Subsystem-neutral record of a scheduled class for which a summary is missing or in some
    ''' state. Its fields mirror the EnsinoBasico event so that ConverteDe can copy them one to one.
    ''' The Profissional service returns this type directly.
    ''' </summary>
    Public Class EventoEmFalta

        Public Property AnoId As Integer
        Public Property Ano As String
        Public Property TurmaId As Integer
        Public Property Turma As String

        ''' <summary>
        ''' Copied from the source event as is and never read by the code here.
        ''' </summary>
        Public Property CodigoEscolaMISI As String

        Public Property EscolaId As Integer
        Public Property Escola As String
        Public Property DisciplinaId As Integer
        Public Property GrupoOpcaoId As Integer
        Public Property TipoDisciplinaId As Integer

        Public Property MatrizCurricularId As Integer
        Public Property Disciplina As String
        ''' <summary>
        ''' Only the date part is used. DataInicio and DataTermo combine it with the HoraInicio and
        ''' HoraTermo text.
        ''' </summary>
        Public Property Dia As Date
        ''' <summary>
        ''' Kept as text, so DataInicio and DataTermo must parse it each time. A value that does not
        ''' parse as a time makes those properties throw.
        ''' </summary>
        Public Property HoraInicio As String
        Public Property HoraTermo As String

        Public Property ProfessorId As Integer
        Public Property Professor As String

        Public Property ProfessorNIF As String
        ''' <summary>
        ''' Copied from the source event as is and never read by the code here.
        ''' </summary>
        Public Property Turno As Integer
        Public Property Estado As EstadoEventoEmFalta

        ''' <summary>
        ''' Decides the AppItem value. Events built by ConverteDe always carry Regular here.
        ''' </summary>
        Public Property ModalidadeEnsino As ModalidadeDeEnsino

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds a full date-time from Dia and HoraInicio on each read. Nothing is cached, so
        ''' changing Dia or HoraInicio changes the result.
        ''' </summary>
        Public ReadOnly Property DataInicio() As Date
            Get
                ' Dia is written as zero-padded day/month/year text and joined with the hour text.
                ' Date.Parse then reads that string with the current culture, so the result
                ' depends on that culture reading day-first dates.
                Return Date.Parse(Dia.To_ddmmyyyy_ZeroPadded & " " & HoraInicio)
            End Get
        End Property

        Public ReadOnly Property DataTermo() As Date
            Get
                ' Same construction as DataInicio but with HoraTermo. No check ensures the end
                ' falls after the start.
                Return Date.Parse(Dia.To_ddmmyyyy_ZeroPadded & " " & HoraTermo)
            End Get
        End Property

        ''' <summary>
        ''' Maps the teaching modality onto the application item used elsewhere to pick a subsystem,
        ''' such as VerificaSeIPValido and GetIdsSumariosAulasConjuntas.
        ''' </summary>
        Public ReadOnly Property AppItem() As Core.Shared.AppItem
            Get
                Select Case ModalidadeEnsino
                    Case ModalidadeDeEnsino.Regular
                        Return Core.Shared.AppItem.Regular
                    Case ModalidadeDeEnsino.Profissional
                        Return Core.Shared.AppItem.Profissional
                    Case ModalidadeDeEnsino.EFA
                        Return Core.Shared.AppItem.EFA
                    ' Any modality without its own case falls back to Regular, so the property
                    ' never throws for a new enum value.
                    Case Else
                        Return Core.Shared.AppItem.Regular
                End Select
            End Get
        End Property


        ''' <summary>
        ''' Converts an EnsinoBasico event into this shared type so it can sit in the same list as
        ''' Profissional events in GetEventosEmFalta. A Nothing input gives Nothing back rather than
        ''' an empty event.
        ''' </summary>
        Public Shared Function ConverteDe(ByVal Origem As TalroZo.EnsinoBasico.SumariosService.EventoEmFalta) As TalroZo.GLOBAL_.SumariosService.EventoEmFalta

            If IsNothing(Origem) Then
                Return Nothing
            End If

            Dim _evento = New TalroZo.GLOBAL_.SumariosService.EventoEmFalta

            With _evento
                .AnoId = Origem.AnoId
                .Ano = Origem.Ano
                .TurmaId = Origem.TurmaId
                .Turma = Origem.Turma
                .EscolaId = Origem.EscolaId
                .Escola = Origem.Escola
                .DisciplinaId = Origem.DisciplinaId
                .GrupoOpcaoId = Origem.GrupoOpcaoId
                .TipoDisciplinaId = Origem.TipoDisciplinaId
                .Disciplina = Origem.Disciplina
                .MatrizCurricularId = Origem.MatrizCurricularId
                .Dia = Origem.Dia
                .HoraInicio = Origem.HoraInicio
                .HoraTermo = Origem.HoraTermo
                .ProfessorId = Origem.ProfessorId
                .Professor = Origem.Professor
                .ProfessorNIF = Origem.ProfessorNIF
                .Turno = Origem.Turno
                .Estado = Origem.Estado
                ' Set by hand rather than copied, because every event from the EnsinoBasico
                ' service belongs to the Regular modality. AppItem therefore resolves to Regular
                ' for converted events.
                .ModalidadeEnsino = ModalidadeDeEnsino.Regular
                .CodigoEscolaMISI = Origem.CodigoEscolaMISI
            End With

            Return _evento
        End Function

    End Class


    ''' <summary>
    ''' Merges missing-summary events from every subsystem that is present. Regular events come
    ''' first, then Profissional events, and they are neither sorted nor deduplicated. If neither
    ''' subsystem is present, the result is an empty list, not Nothing.
    ''' </summary>
    Public Function GetEventosEmFalta(ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal anoLetivo As Integer, idProfessorOpcional As Integer, Optional ByVal apenasLetivas As Boolean = False, Optional ByVal sumariosAntesDe As Nullable(Of Date) = Nothing) As List(Of EventoEmFalta)

        Dim listaRetorno = New List(Of EventoEmFalta)

        If SubSistema.TemRegular Then
            ' Only the Regular service receives apenasLetivas. The Profissional call below has no
            ' such argument, so that flag has no effect on Profissional events.
            Dim eventosRegular = New TalroZo.EnsinoBasico.SumariosService().GetEventosEmFalta(dataInicio, dataTermo, anoLetivo, idProfessorOpcional, apenasLetivas, sumariosAntesDe)
            ' Each Regular event is converted into the shared type. A Nothing element stays
            ' Nothing after ConverteDe.
            listaRetorno.AddRange((From x In eventosRegular Select TalroZo.GLOBAL_.SumariosService.EventoEmFalta.ConverteDe(x)))
        End If

        If SubSistema.TemProfissional(False) Then
            Dim eventosProfissional = New TalroZo.Profissional.SumariosService().GetEventosEmFalta(dataInicio, dataTermo, anoLetivo, idProfessorOpcional, sumariosAntesDe)
            ' Added without conversion, because the Profissional service already returns this
            ' shared EventoEmFalta type.
            listaRetorno.AddRange(eventosProfissional)
        End If

        Return listaRetorno

    End Function

    ''' <summary>
    ''' Sends the IP check to the subsystem that owns the class. Any AppItem other than Regular or
    ''' Profissional skips the check.
    ''' </summary>
    Public Shared Function VerificaSeIPValido(ByVal pkTurma As Integer, ByVal app As Core.Shared.AppItem, ByVal ip As String, ByVal fkEscola As Integer) As ValidationResult

        Select Case app
            Case Core.Shared.AppItem.Regular
                Return TalroZo.EnsinoBasico.SumariosService.VerificaSeIPValido(pkTurma, ip, fkEscola)
            Case Core.Shared.AppItem.Profissional
                Return TalroZo.Profissional.SumariosService.VerificaSeIPValido(pkTurma, ip, fkEscola)
        End Select

        ' Reached only when app matched neither case, so such apps are treated as valid.
        Return ValidationResult.ValidResult()
    End Function


    ''' <summary>
    ''' Returns the summary ids that share one joint-class key. Profissional uses its own service.
    ''' Every other AppItem, not only Regular, goes to the EnsinoBasico professor service.
    ''' </summary>
    Public Shared Function GetIdsSumariosAulasConjuntas(ByVal app As Core.Shared.AppItem, ByVal guidAulasConjuntas As String) As List(Of Integer)

        If app = Core.Shared.AppItem.Profissional Then
            Return TalroZo.Profissional.SumariosService.GetIdsSumariosAulasConjuntas(guidAulasConjuntas)
        Else
            Return TalroZo.EnsinoBasico.ProfessorServiceNovoLayout.GetIdsSumariosAulasConjuntas(guidAulasConjuntas)
        End If

    End Function

    ''' <summary>
    ''' Finds the joint-class key of one summary together with the ids of all summaries sharing it,
    ''' returned as a (key, ids) tuple. App dispatch works the same way as in
    ''' GetIdsSumariosAulasConjuntas.
    ''' </summary>
    Public Shared Function GetIdsSumariosComKeyAulasConjuntas(ByVal app As Core.Shared.AppItem, ByVal idSumario As Integer) As Tuple(Of String, List(Of Integer))

        If app = Core.Shared.AppItem.Profissional Then
            Return TalroZo.Profissional.SumariosService.GetIdsSumariosComKeyAulasConjuntas(idSumario)
        Else
            Return TalroZo.EnsinoBasico.ProfessorServiceNovoLayout.GetIdsSumariosComKeyAulasConjuntas(idSumario)
        End If

    End Function

    ''' <summary>
    ''' Lists a teacher's summaries with a description inside a date window, newest first, for
    ''' copying into a new summary. Each row's class label gets the abbreviated year name, and each
    ''' row is flagged for attached resources. The list is then reduced to one entry per distinct
    ''' description text.
    ''' </summary>
    Public Function GetSumariosParaCopiar(ByVal idAplicacao As Integer, ByVal idProfessor As Integer, ByVal dataInicio As Date, ByVal dataTermo As Date) As List(Of TalroZo.DALDTOs.DTOSumarioParaCopiar)

        Dim lista As List(Of TalroZo.DALDTOs.DTOSumarioParaCopiar)

        ' idAplicacao is an integer compared against the AppItem enum. Every value other than
        ' Profissional reads the EnsinoBasico database.
        If idAplicacao = Core.Shared.AppItem.Profissional Then
            ' Both windows bounds are cut to their date part, so the filter compares DataSumario
            ' against midnight of dataInicio and midnight of dataTermo. The projected aliases must
            ' match the DTOSumarioParaCopiar property names for ExecuteTypedList to fill them.
            lista = BriteRix.DAL.DB.Select(BriteRix.DAL.ProfessorSumario.Columns.Pk_ProfessorSumario & " IdSumario",
                                                        BriteRix.DAL.Turma.Columns.Fk_Ano & " IdAno",
                                                        BriteRix.DAL.Turma.Columns.Designacao & " Turma",
                                                        BriteRix.DAL.Turma.Columns.AnoLectivo & " AnoLetivo",
                                                        BriteRix.DAL.Disciplina.Columns.NomeExtenso & " Disciplina",
                                                        BriteRix.DAL.ProfessorSumario.Columns.DataSumario,
                                                        BriteRix.DAL.ProfessorSumario.Columns.DescricaoSumario,
                                                        CStr(1) & " IdAplicacao") _
                .From(BriteRix.DAL.ProfessorSumario.Schema) _
                .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.ProfessorSumario.Fk_TurmaColumn) _
                .InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, BriteRix.DAL.ProfessorSumario.Fk_DisciplinaColumn) _
                .Where(BriteRix.DAL.ProfessorSumario.Fk_ProfessorColumn).IsEqualTo(idProfessor) _
                .And(BriteRix.DAL.ProfessorSumario.Columns.DescricaoSumario).IsNotNull() _
                .And(BriteRix.DAL.ProfessorSumario.Columns.DataSumario).IsGreaterThanOrEqualTo(dataInicio.Date) _
                .And(BriteRix.DAL.ProfessorSumario.Columns.DataSumario).IsLessThanOrEqualTo(dataTermo.Date) _
                .OrderDesc(BriteRix.DAL.ProfessorSumario.Columns.DataSumario) _
                .ExecuteTypedList(Of TalroZo.DALDTOs.DTOSumarioParaCopiar)()
        Else
            ' Unlike the Profissional query, this one also projects SumarioAulasConjuntas.
            ' Profissional rows therefore get no joint-class key from the query, and contribute
            ' nothing to the key list built further down.
            lista = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario & " IdSumario",
                                                        InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & " IdAno",
                                                        InovarDal.DALENSINOBASICO.Turma.Columns.Designacao & " Turma",
                                                        InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " AnoLetivo",
                                                        InovarDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina",
                                                        InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.DataSumario,
                                                        InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.DescricaoSumario,
                                                        CStr(2) & " IdAplicacao",
                                                        InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas) _
                .From(InovarDal.DALENSINOBASICO.ProfessorSumario.Schema) _
                .InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.ProfessorSumario.Fk_TurmaColumn) _
                .InnerJoin(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, InovarDal.DALENSINOBASICO.ProfessorSumario.Fk_DisciplinaColumn) _
                .Where(InovarDal.DALENSINOBASICO.ProfessorSumario.Fk_ProfessorColumn).IsEqualTo(idProfessor) _
                .And(InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.DescricaoSumario).IsNotNull() _
                .And(InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.DataSumario).IsGreaterThanOrEqualTo(dataInicio.Date) _
                .And(InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.DataSumario).IsLessThanOrEqualTo(dataTermo.Date) _
                .OrderDesc(InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.DataSumario) _
                .ExecuteTypedList(Of TalroZo.DALDTOs.DTOSumarioParaCopiar)()
        End If

        Dim listaFinal = New List(Of TalroZo.DALDTOs.DTOSumarioParaCopiar)

        If lista Is Nothing OrElse Not lista.Any Then
            Return listaFinal
        End If

        ' Year names are fetched once for all distinct year ids in the result, rather than once
        ' per row.
        Dim hashAnos = TalroZo.EnsinoBasico.UtilService.HashNomeAnoEscolar(lista.Select(Function(x) x.IdAno))

        For Each sumario In lista
            ' Rows whose description is only whitespace are dropped. The SQL filter excludes only
            ' NULL values, not blank ones.
            If String.IsNullOrWhiteSpace(sumario.DescricaoSumario) Then
                Continue For
            End If

            ' Rows whose year id has no name in the lookup are dropped rather than shown with a
            ' partial class label.
            If Not hashAnos.ContainsKey(sumario.IdAno) Then
                Continue For
            End If

            Dim nomeAno = hashAnos(sumario.IdAno)
            Dim nomeAnoAbreviado = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(sumario.IdAno, sumario.AnoLetivo, nomeAno)
            ' The class label becomes the abbreviated year name, a space, then the class
            ' designation stored on the DTO.
            sumario.Turma = String.Format("{0} {1}", nomeAnoAbreviado, sumario.Turma)
            listaFinal.Add(sumario)
        Next

        If Not listaFinal.Any Then
            Return listaFinal
        End If

        Dim idsSumarios = listaFinal.Select(Function(x) x.IdSumario).ToList
        Dim guidsAulasConjuntas = listaFinal.Select(Function(x) x.SumarioAulasConjuntas).Where(Function(k) Not String.IsNullOrWhiteSpace(k)).Distinct.ToList
        ' One lookup is built over every kept summary id and every distinct non-blank joint-class
        ' key. The loop below then asks it about each row without more database round trips.
        Dim lookupRecursos = New TalroZo.GLOBAL_.SumariosRecursos.SumariosRecursosLookup(idsSumarios, guidsAulasConjuntas, TalroZo.DALDTOs.TipoSumarioEnum.Aula, CType(idAplicacao, Core.Shared.AppItem))

        For Each sumario In listaFinal
            ' The joint-class key is passed alongside the id, so a row can be flagged through
            ' resources linked to its key as well as to its own id.
            sumario.TemRecursos = lookupRecursos.HasRecursos(sumario.IdSumario, sumario.SumarioAulasConjuntas)
        Next

        ' Rows are grouped by identical description text. Each group keeps its newest row that has
        ' resources, falling back to its newest row overall. For example, three rows with the same
        ' text dated on days 10, 12 and 15, where only day 12 has resources, yield the day-12 row.
        ' Groups come out in order of first appearance, which is newest first.
        Return listaFinal.GroupBy(Function(s) s.DescricaoSumario).Select(Function(g)
                                                                              Dim comRecursos = g.Where(Function(x) x.TemRecursos).OrderByDescending(Function(x) x.DataSumario).FirstOrDefault
                                                                              If comRecursos Is Nothing Then
                                                                                  Return g.OrderByDescending(Function(x) x.DataSumario).First
                                                                              End If
                                                                              Return comRecursos
                                                                          End Function).ToList

    End Function

    ''' <summary>
    ''' Loads one summary's description and joint-class key as a (description, key) tuple. An
    ''' unknown id gives two empty strings, and NULL columns also come back as empty strings through
    ''' the Try defaults.
    ''' </summary>
    Public Function GetDadosSumarioParaCopiar(ByVal idSumario As Integer, ByVal idAplicacao As Integer) As Tuple(Of String, String)

        Dim retorno = Tuple.Create("", "")
        Dim dt As DataTable
        Dim row As DataRow

        If idAplicacao = Core.Shared.AppItem.Profissional Then
            Dim dtProfissional = BriteRix.DAL.DB.Select(BriteRix.DAL.ProfessorSumario.Columns.DescricaoSumario, BriteRix.DAL.ProfessorSumario.Columns.SumarioAulasConjuntas) _
                .From(BriteRix.DAL.ProfessorSumario.Schema) _
                .Where(BriteRix.DAL.ProfessorSumario.Pk_ProfessorSumarioColumn).IsEqualTo(idSumario) _
                .ExecuteDataSet().Tables(0)

            If dtProfissional.Rows.Count = 0 Then
                Return retorno
            End If

            Dim rowProfissional = dtProfissional.Rows(0)
            ' A summary without a joint-class key yields an empty string here rather than Nothing,
            ' so callers can test for an empty string alone.
            Dim aulasConjuntas = rowProfissional.Try(Of String)(BriteRix.DAL.ProfessorSumario.Columns.SumarioAulasConjuntas, "")
            Return Tuple.Create(rowProfissional.Try(Of String)(BriteRix.DAL.ProfessorSumario.Columns.DescricaoSumario, ""), aulasConjuntas)
        Else
            dt = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.DescricaoSumario, InovarDal.DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas) _
                .From(InovarDal.DALENSINOBASICO.ProfessorSumario.Schema) _
                .Where(InovarDal.DALENSINOBASICO.ProfessorSumario.Pk_ProfessorSumarioColumn).IsEqualTo(idSumario) _
                .ExecuteDataSet().Tables(0)

            If dt.Rows.Count = 0 Then
                Return retorno
            End If

            row = dt.Rows(0)
            Return Tuple.Create(row.Try(Of String)(BriteRix.DAL.ProfessorSumario.Columns.DescricaoSumario, ""), row.Try(Of String)(BriteRix.DAL.ProfessorSumario.Columns.SumarioAulasConjuntas, ""))
        End If

    End Function

    ''' <summary>
    ''' Emails guardians about absences registered on a given day, one email per student that
    ''' combines every matching absence from both subsystems. Each email sent is recorded through
    ''' GravaEmailEnviado. Any exception anywhere is logged and stops the whole run, so students
    ''' after the failure get no email.
    ''' </summary>
    Public Sub SendEmailsFaltas_EE(ByVal Dia As Date)

        Dim sql As String = ""
        Dim listaEmails = New List(Of EmailsFaltas_EE)
        Dim emailEscola As String = ""
        Dim smtp As String = ""
        Dim loginSMTP As String = ""
        Dim passwSMTP As String = ""
        Dim portaSMTP As String = ""
        Dim smtpEnableSSL As Boolean = False
        Dim nomeEscola As String = ""

        Try
            ' The active Regular school year limits the Regular query. The Profissional branch
            ' looks up its own year separately.
            Dim anoLetivo = New TalroZo.EnsinoBasico.AnoLectivoService().GetAnoLectivoActivo(1)
            Dim emailService = New TalroZo.EMAIL.EmailService()

            If SubSistema.TemRegular Then
                Dim servicoDadosExtra = New DadosExtraTurmaService()
                Dim pkTipoFalta As Integer = 0
                ' The absence type is found through its TipoFalta column value rather than by key.
                ' If no such row exists, pkTipoFalta stays 0 and the query filters on that value
                ' instead.
                Dim tipoFalta = New InovarDal.DALMISI.TipoFaltum(InovarDal.DALMISI.TipoFaltum.Columns.TipoFalta, 1)
                If Not tipoFalta.IsNew Then
                    pkTipoFalta = tipoFalta.Pk_TipoFalta
                End If

                sql = "SELECT M_MatriculaFalta.DataFalta, M_MatriculaFalta.HoraInicio, M_MatriculaFalta.HoraTermo, C_Disciplina.NomeExtenso, M_Turma.FK_Ano, M_Turma.Designacao, "
                sql &= "M_Matricula.FK_EncarregadoEducacao, M_Matricula.FK_Aluno, M_Turma.PK_Turma, M_Turma.FK_ProfessorDirectorTurma, M_Matricula.PK_Matricula "
                sql &= "FROM M_MatriculaFalta INNER JOIN "
                sql &= "M_LinhaMatricula ON M_MatriculaFalta.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula INNER JOIN "
                sql &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
                sql &= "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
                sql &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
                sql &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
                sql &= "C_MatrizCurricular ON M_OfertaCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN "
                sql &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina "
                ' Absences are chosen by the day they were recorded (CreatedOn), not by DataFalta.
                ' So an absence for an earlier lesson that was entered on Dia is included, and the
                ' email lists its own date.
                sql &= "WHERE (M_MatriculaFalta.FK_TipoFalta = @p1) AND (YEAR(M_MatriculaFalta.CreatedOn) = @p2) AND (MONTH(M_MatriculaFalta.CreatedOn) = @p3) "
                sql &= "AND (DAY(M_MatriculaFalta.CreatedOn) = @p4) AND (M_Turma.AnoLectivo = @p5)"

                Dim dtFaltas = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Regular, sql,
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p1", pkTipoFalta),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p2", Dia.Year),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p3", Dia.Month),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p4", Dia.Day),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p5", anoLetivo))

                If dtFaltas.Rows.Count > 0 Then
                    ' School email and printed name come from the Regular identity data here. The
                    ' Profissional branch fills them only when this branch left the email blank.
                    Dim escola = New InovarDal.DALIDENT.Escola(1)
                    emailEscola = escola.Email
                    nomeEscola = escola.NomeImpressao

                    ' Maps each class allowed to send absence emails to the address used as sender
                    ' and reply-to. Classes missing from the map are skipped in the loop below.
                    Dim turmasEnviar = EmailFaltas_GetTurmasEnviar(Core.Shared.AppItem.Regular, dtFaltas, emailEscola)

                    If turmasEnviar.Any Then
                        ' Regular SMTP settings are read only when at least one class qualifies.
                        ' Otherwise loginSMTP stays empty and the Profissional branch supplies the
                        ' settings.
                        Dim configuracao = New InovarDal.DALENSINOBASICO.Configuracao(1)
                        smtp = configuracao.Smtp
                        loginSMTP = configuracao.LoginSMTP
                        passwSMTP = configuracao.PasswSMTP
                        portaSMTP = configuracao.PortaSMTP
                        smtpEnableSSL = configuracao.SMTPEnableSSL

                        ' Caches abbreviated year names per year id, so each NomeAnoEscolar row is
                        ' loaded once per run.
                        Dim nomesAnos = New Dictionary(Of Integer, String)
                        Dim alunos = dtFaltas.Distinct("FK_Aluno").ToList

                        For Each idAluno In alunos
                            ' Each student's rows are picked with a DataTable filter expression
                            ' built from the numeric id.
                            Dim linhas = dtFaltas.Select("FK_Aluno = " & idAluno)
                            For Each linha In linhas
                                Dim pkTurma = linha.Try("PK_Turma", 0)
                                If Not turmasEnviar.ContainsKey(pkTurma) Then
                                    Continue For
                                End If

                                Dim emailDT = turmasEnviar(pkTurma)
                                Dim idEncarregado = linha.Try("FK_EncarregadoEducacao", 0)
                                ' Rows without a guardian link are skipped. The guardian record
                                ' and email are then loaded per row, since the Regular query
                                ' returns only the guardian id.
                                If idEncarregado = 0 Then
                                    Continue For
                                End If

                                Dim encarregado = New InovarDal.DALIDENT.EncarregadoEducacao(idEncarregado)
                                ' Skips the row when the guardian record does not exist, its email
                                ' is empty, or the email is shorter than three characters.
                                If Not (Not encarregado.IsNew AndAlso Not encarregado.Email.NullOrEmpty) OrElse Len(encarregado.Email) < 3 Then
                                    Continue For
                                End If

                                Dim idAno = linha.Try("FK_Ano", 0)
                                If Not nomesAnos.ContainsKey(idAno) Then
                                    Dim nomeAno = New InovarDal.DALIDENT.NomeAnoEscolar(idAno)
                                    nomesAnos.Add(idAno, nomeAno.NomeAbreviadoParaTurma)
                                End If

                                Dim turma = nomesAnos(idAno) & " " & linha.Try(Of String)("Designacao", "")
                                Dim disciplina = linha.Try(Of String)("NomeExtenso", "")
                                Dim diaFalta = linha.Try(Of Date)("DataFalta", New Date(1900, 1, 1)).Date
                                Dim horaInicio = linha.Try(Of String)("HoraInicio", "")
                                Dim horaTermo = linha.Try(Of String)("HoraTermo", "")
                                Dim aluno = New InovarDal.DALIDENT.IdentAluno(idAluno)

                                ' One buffered item per absence row. The application tag stored
                                ' here is later saved with the sent-email record.
                                listaEmails.Add(New EmailsFaltas_EE(idAluno, aluno.Nome, diaFalta, horaInicio, horaTermo, turma, disciplina, encarregado.Email, encarregado.Nome, emailDT, linha.Try("PK_Matricula", 0), "INOVAR-ALUNOS"))
                            Next
                        Next
                    End If
                End If
            End If

            If SubSistema.TemProfissional(False) Then
                ' The Profissional school year is looked up in its own data layer and passed as
                ' @p1 below.
                Dim anoLetivoProfissional = New BriteRix.DAL.AnoLectivoService().AnoLetivoInteiro(1)
                Dim servicoDadosExtraProfissional = New DadosExtraTurmaProfissionalService()

                sql = "SELECT M_LinhaMatriculaFalta.DataFalta, M_TempoTipoFalta.HoraInicio, M_TempoTipoFalta.HoraTermo, C_Disciplina.NomeExtenso, M_Turma.FK_Ano, "
                sql &= "M_Turma.Designacao, D_EncarregadoEducacao.Email, M_Matricula.FK_Aluno, M_Turma.PK_Turma, M_Turma.FK_ProfessorDirectorTurma, M_Matricula.PK_Matricula, D_EncarregadoEducacao.Nome AS NomeEE "
                sql &= "FROM  M_TempoTipoFalta INNER JOIN "
                sql &= "M_LinhaMatriculaFalta ON M_TempoTipoFalta.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta INNER JOIN "
                sql &= "M_LinhaMatricula ON M_LinhaMatriculaFalta.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula INNER JOIN "
                sql &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
                sql &= "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
                sql &= "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
                sql &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
                sql &= "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN "
                sql &= "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN "
                sql &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
                sql &= "D_TipoFalta ON M_TempoTipoFalta.Fk_TipoFalta = D_TipoFalta.PK_TipoFalta INNER JOIN "
                sql &= "D_EncarregadoEducacao ON M_Matricula.EncarregadoEducacao = D_EncarregadoEducacao.PK_EncarregadoEducacao "
                ' Unlike the Regular query, this one filters the absence type by its TipoFalta
                ' value directly. It also drops guardians without an email in SQL and returns the
                ' guardian email and name in each row, so no per-row guardian lookup is needed.
                sql &= "WHERE (D_TipoFalta.TipoFalta = 1) AND (M_Turma.AnoLectivo = @p1) AND (ISNULL(D_EncarregadoEducacao.Email, '') <> '') "
                sql &= "AND (YEAR(M_LinhaMatriculaFalta.CreatedOn) = @p2) AND (MONTH(M_LinhaMatriculaFalta.CreatedOn) = @p3) "
                sql &= "AND (DAY(M_LinhaMatriculaFalta.CreatedOn) = @p4) "

                Dim dtFaltas = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Profissional, sql,
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p1", anoLetivoProfissional),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p2", Dia.Year),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p3", Dia.Month),
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("p4", Dia.Day))

                If dtFaltas.Rows.Count > 0 Then
                    Dim anoCurricular123 As Boolean = False

                    ' A school email already set by the Regular branch is kept, so with both
                    ' subsystems present the Regular school identity is used for every email.
                    If Trim(emailEscola) = "" Then
                        Dim escola = New BriteRix.DAL.Escola(1)
                        emailEscola = escola.Email
                        nomeEscola = escola.NomeImpressao
                    End If

                    Dim turmasEnviar = EmailFaltas_GetTurmasEnviar(Core.Shared.AppItem.Profissional, dtFaltas, emailEscola)

                    If turmasEnviar.Any Then
                        Dim configuracao = New BriteRix.DAL.Configuracao(1)
                        ' The curricular-year naming option defaults to False when configuration
                        ' is missing or the value is unset. It decides how
                        ' GetDescricaoAnoCurricular words each year.
                        If Not configuracao.IsNew AndAlso configuracao.AnoCurricular123HasValue Then
                            anoCurricular123 = configuracao.AnoCurricular123
                        End If

                        ' Profissional SMTP settings are used only when the Regular branch set no
                        ' login, so a configured Regular server serves students from both
                        ' subsystems.
                        If Trim(loginSMTP) = "" Then
                            smtp = configuracao.Smtp
                            loginSMTP = configuracao.LoginSMTP
                            passwSMTP = configuracao.PasswSMTP
                            portaSMTP = configuracao.PortaSMTP
                            smtpEnableSSL = configuracao.SMTPEnableSSL
                        End If

                        Dim anosCurriculares = New Dictionary(Of Integer, String)
                        Dim alunos = dtFaltas.Distinct("FK_Aluno").ToList

                        For Each idAluno In alunos
                            Dim linhas = dtFaltas.Select("FK_Aluno = " & idAluno)
                            For Each linha In linhas
                                Dim pkTurma = linha.Try("PK_Turma", 0)
                                If Not turmasEnviar.ContainsKey(pkTurma) Then
                                    Continue For
                                End If

                                Dim emailDT = turmasEnviar(pkTurma)
                                Dim emailEE = linha.Try(Of String)("Email", "")
                                ' Addresses shorter than three characters after trimming are
                                ' skipped. The SQL filter has already removed empty ones.
                                If Trim(emailEE).Length < 3 Then
                                    Continue For
                                End If

                                Dim idAno = linha.Try("FK_Ano", 0)
                                If Not anosCurriculares.ContainsKey(idAno) Then
                                    ' Year descriptions are cached per year id for the rest of the
                                    ' run, just as nomesAnos is in the Regular branch.
                                    anosCurriculares.Add(idAno, BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(idAno, anoCurricular123))
                                End If

                                Dim turma = anosCurriculares(idAno) & " " & linha.Try(Of String)("Designacao", "")
                                Dim disciplina = linha.Try(Of String)("NomeExtenso", "")
                                Dim diaFalta = linha.Try(Of Date)("DataFalta", New Date(1900, 1, 1)).Date
                                Dim horaInicio = linha.Try(Of String)("HoraInicio", "")
                                Dim horaTermo = linha.Try(Of String)("HoraTermo", "")
                                Dim aluno = New InovarDal.DALIDENT.IdentAluno(idAluno)

                                listaEmails.Add(New EmailsFaltas_EE(idAluno, aluno.Nome, diaFalta, horaInicio, horaTermo, turma, disciplina, emailEE, linha.Try(Of String)("NomeEE", ""), emailDT, linha.Try("PK_Matricula", 0), "INOVAR-PROFISSIONAL"))
                            Next
                        Next
                    End If
                End If
            End If

            ' Without an SMTP login from either subsystem, nothing is sent or recorded, even when
            ' absences were buffered.
            If Trim(loginSMTP) = "" Then
                Return
            End If

            Dim util = New UtilService()
            ' Only Item1 of this pair is used below, as the friendly sender name.
            Dim emailNomeAmigavel = New TalroZo.EMAIL.EmailService().Get_EmailNomeAmigavel_EmailRespondPara()

            ' Groups the buffered absences by student, so one email per student covers absences
            ' from both subsystems.
            For Each pkAluno In listaEmails.Distinct(Function(x) x._PKAluno).ToList
                Dim nomeAluno As String = ""
                Dim faltas As String = ""
                Dim emailEE As String = ""
                Dim emailDT As String = ""
                Dim aplicacao As String = ""
                Dim pkMatricula As Integer = 0
                Dim nomeEE As String = ""

                ' Absences are listed by date, then by start-hour text. The guardian, DT address,
                ' application tag and enrolment of the last row in this order are the ones used,
                ' so if rows for one student differ in these fields, only the last row's values
                ' count.
                For Each falta In listaEmails.Where(Function(x) x._PKAluno = pkAluno).OrderBy(Function(x) x._DiaFalta).ThenBy(Function(x) x._HoraInicio)
                    nomeAluno = falta._NomeAluno
                    emailEE = falta._EmailEE
                    nomeEE = falta._NomeEE
                    emailDT = falta._EmailDTDisponivel
                    aplicacao = falta._Aplicacao
                    pkMatricula = falta._PKMatricula
                    ' Each absence adds one line of the form date, start hour, subject, each line
                    ' ending in CRLF.
                    faltas &= falta._DiaFalta.To_ddmmyyyy_ZeroPadded & ", " & falta._HoraInicio & ", " & falta._Disciplina & vbCrLf
                Next

                Dim corpo = "Hoje, " & Dia.To_ddmmyyyy_ZeroPadded & ", foram assinaladas as seguintes faltas injustificadas ao seu educando, " & nomeAluno & ":" & vbCrLf & vbCrLf
                corpo &= faltas
                corpo &= vbCrLf & "Caso digam respeito a ausências justificáveis ao abrigo da lei, dentro do prazo legal: " & vbCrLf
                corpo &= "- remeta, pelo InovarConsulta, os respetivos comprovativos;" & vbCrLf
                corpo &= "- ou justifique-as via app InovarSige;" & vbCrLf
                corpo &= "- ou entre em contacto com o diretor de turma."

                ' Students whose final guardian address fails EmailValido get no email and no
                ' sent-email record.
                If util.EmailValido(emailEE) Then
                    Dim assunto = nomeEscola & ": faltas injustificadas de educando"
                    Dim erro = emailService.SendEmailComAnexos_V2(nomeEscola, smtp, loginSMTP, passwSMTP, portaSMTP, smtpEnableSSL, assunto, emailDT, emailEE, corpo, New List(Of BriteRix.DALDTOs.DTOAnexoEmail), emailNomeAmigavel.Item1, emailDT, Nothing)
                    ' SendEmailComAnexos_V2 reports failure through its returned text, so an empty
                    ' or Nothing string means the email was sent.
                    Dim enviado = String.IsNullOrEmpty(erro)
                    ' Every attempt is recorded with its success flag and error text. The
                    ' enrolment key is stored negated in the last argument.
                    Dim emailEnviado = New BriteRix.DALDTOs.DTOEmailEnviado(0, aplicacao, 0, 0, 0, Now, emailDT, emailEE, assunto, corpo, nomeEE, enviado, erro, New List(Of BriteRix.DALDTOs.DTOAnexoEmail), -1 * pkMatricula)
                    emailService.GravaEmailEnviado(emailEnviado, 0, "INOVAR EMAIL AUTOMATICO FALTAS", "", "INOVAR EMAIL AUTOMATICO FALTAS")
                End If
            Next

        Catch ex As Exception
            ' The exception is logged once with its full text. The method returns normally, so
            ' callers are not told of the failure.
            Dim log = New TalroZo.EnsinoBasico.LogService("INOVAR EMAIL AUTOMATICO FALTAS", "")
            log.SetLog("ERRO ENVIO AUTOMATICO EMAIL FALTAS", ex.ToString(), Nothing, "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a map from class key to the email address used as sender and reply-to for that
    ''' class's absence emails. A class is included only when its extra data holds a summaries
    ''' section that sets PermitirEnvioEmailComFaltas. An empty or unmappable table gives an empty
    ''' map.
    ''' </summary>
    Private Shared Function EmailFaltas_GetTurmasEnviar(ByVal app As Core.Shared.AppItem, ByVal dt As DataTable, ByVal emailEscola As String) As Dictionary(Of Integer, String)

        Dim turmasEnviar = New Dictionary(Of Integer, String)
        ' ToTypedList maps columns by name, so each query passed in must project PK_Turma and
        ' FK_ProfessorDirectorTurma.
        Dim turmas = dt.ToTypedList(Of EmailFaltas_TurmasHelper)()

        If turmas Is Nothing OrElse Not turmas.Any Then
            Return turmasEnviar
        End If

        Dim servicoDadosExtra = DadosExtraTurmaFactory.GetService(app)

        ' Absence rows are grouped by class, so each class's extra data is loaded once no matter
        ' how many absences it has.
        For Each grupo In turmas.GroupBy(Function(x) x.PK_Turma)
            Dim dadosExtra = servicoDadosExtra.GetDadosExtraRaw(grupo.Key)
            ' Classes with no summaries section in their extra data are left out, meaning no email
            ' is sent for their absences.
            If Not servicoDadosExtra.Exists(dadosExtra, IDadosExtraTurmaService.Key.SUMARIOS) Then
                Continue For
            End If

            Dim configSumario = servicoDadosExtra.Get(Of InovarDal.DataStructRegular.ConfigTurmaSumario)(dadosExtra)
            If Not configSumario.PermitirEnvioEmailComFaltas Then
                Continue For
            End If

            ' Uses the school address unless the class has a director (id above 0) and its student
            ' settings set EmailDTDisponivel. In that case the director's own email is used
            ' instead.
            Dim email = emailEscola
            ' Every row in the group comes from the same class, so the first row's director id
            ' stands for the whole group.
            Dim idDirectorTurma = grupo.First.FK_ProfessorDirectorTurma
            If idDirectorTurma > 0 Then
                Dim configAluno = servicoDadosExtra.Get(Of InovarDal.DataStructRegular.ConfigTurmaAluno)(dadosExtra)
                If configAluno.EmailDTDisponivel Then
                    email = New TalroZo.EnsinoBasico.ProfessorService().DaEmailDoProfessor(idDirectorTurma)
                End If
            End If

            turmasEnviar(grupo.Key) = email
        Next

        Return turmasEnviar

    End Function

    ''' <summary>
    ''' Typed row for EmailFaltas_GetTurmasEnviar. Its property names must match the projected
    ''' column names of both absence queries.
    ''' </summary>
    Private Class EmailFaltas_TurmasHelper

        Public Property PK_Turma As Integer
        Public Property FK_ProfessorDirectorTurma As Integer

    End Class

    ''' <summary>
    ''' One buffered absence waiting to be emailed, with the student, lesson details, guardian
    ''' contact, sender address and the enrolment and application tag needed for the sent-email
    ''' record.
    ''' </summary>
    Private Class EmailsFaltas_EE
        Public Property _PKAluno As Integer
        Public Property _NomeAluno As String
        Public Property _DiaFalta As Date
        Public Property _HoraInicio As String
        Public Property _HoraFim As String
        Public Property _Turma As String
        Public Property _Disciplina As String

        Public Property _EmailEE As String

        Public Property _NomeEE As String
        Public Property _EmailDTDisponivel As String
        Public Property _PKMatricula As Integer
        Public Property _Aplicacao As String
        Public Sub New(ByVal PKAluno As Integer, ByVal NomeAluno As String, ByVal DiaFalta As Date, ByVal HoraInicio As String, ByVal HoraFim As String, ByVal Turma As String, ByVal Disciplina As String, ByVal EmailEE As String,
                       ByVal NomeEE As String, ByVal EmailDTDisponivel As String, ByVal PKMatricula As Integer, ByVal Aplicacao As String)
            _PKAluno = PKAluno
            _NomeAluno = NomeAluno
            _DiaFalta = DiaFalta
            _HoraInicio = HoraInicio
            _HoraFim = HoraFim
            _Turma = Turma
            _Disciplina = Disciplina
            _EmailEE = EmailEE
            _NomeEE = NomeEE
            _EmailDTDisponivel = EmailDTDisponivel
            _PKMatricula = PKMatricula
            _Aplicacao = Aplicacao

        End Sub

    End Class

    ''' <summary>
    ''' Status of a missing-summary event. Each Description attribute holds the display text for its
    ''' value, and the explicit integer values 0 to 3 keep the numbering fixed.
    ''' </summary>
    Public Enum EstadoEventoEmFalta As Integer
        <System.ComponentModel.Description("Falta")>
        Falta = 0
        <System.ComponentModel.Description("Não elaborado")>
        NaoElaborado = 1
        <System.ComponentModel.Description("Não assinado")>
        NaoAssinado = 2
        <System.ComponentModel.Description("Elaborado")>
        Elaborado = 3
    End Enum

End Class

End Namespace
