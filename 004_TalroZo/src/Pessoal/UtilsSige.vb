' Collects staff users from a SOAP web service, imports badge-reader accesses from a REST service
' into daily log tables, and compares those accesses against staff schedules to flag missed or
' mistimed entries and exits. It also builds the list of non-teaching staff accesses still to be
' exported, and records what was sent. SaveRegistoLogControloAcessos writes a D_LogCtrAcessoSige
' header per day with its detail rows, and CheckFaltasPorControloAcesso reads them back, so the
' import must run for a date range before that range is checked. The export uses
' D_LogCtrAcessoEnvioSIGA: GetControloAcessosSIGE_SIGA appends rows to it,
' UpdateLogEnvioAcessosSIGE_SIGA marks rows as validated, getIDsAcessosSIGE_SIGA_JaValidados reads
' those marks so later exports skip them, and LimpaRegistosAntigos trims old rows.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Text.RegularExpressions
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports SubsonicHelpers = InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers

Namespace Pessoal


  Partial Public Class UtilsSige


    ''' <summary>
    ''' Returns an empty list when the client cannot be opened. Exceptions raised while fetching are
    ''' not caught here: the Finally block closes the client and the exception then reaches the
    ''' caller.
    ''' </summary>
    Public Function GetListaUtilizadoresSIGE(WebsServURL As String, PBar As MilaLia.Core.Shared.ProgressReporter) As List(Of DtoUtilizadorSIGE)

      Dim L As New List(Of DtoUtilizadorSIGE)

      ' PBar is optional, so every progress call is guarded. The three steps are opening the
      ' connection, fetching users and finishing.
      If PBar IsNot Nothing Then PBar.SetMinMax(1, 3)
      If PBar IsNot Nothing Then PBar.ReportProgress(1, "A abrir ligação ao SIGE", "A abrir ligação ao SIGE")
      Dim C As Sige3ws36.SIGE3WebServiceSoapClient = Nothing
      ' A failed connection is swallowed and yields the empty list, so the caller cannot tell an
      ' unreachable service apart from a service with no users.
      Try
        Dim ConnSige As New SIGE3WebServiceConn.Sige3Connection
        C = ConnSige.OpenConnection(WebsServURL)
      Catch ex As Exception
        Return L
      End Try

      Try
      If PBar IsNot Nothing Then PBar.ReportProgress(2, "A obter utilizadores do SIGE", "A obter utilizadores do SIGE")
      ' Two calls are made, one per user type, and the results are concatenated with staff users
      ' first and teachers after.
      Dim LUtilizadores As List(Of Sige3ws36.WSUtilizador) = C.GetAllUtilizadorByTipo(Sige3ws36.UtilizadorTipos.funcionario).ToList
      LUtilizadores.AddRange(C.GetAllUtilizadorByTipo(Sige3ws36.UtilizadorTipos.professor).ToList)

      ' Only the two requested types are kept, so any other Tipo the service returns is dropped
      ' before mapping.
      For Each u As Sige3ws36.WSUtilizador In LUtilizadores.Where(Function(x) x.Tipo = Sige3ws36.UtilizadorTipos.funcionario OrElse x.Tipo = Sige3ws36.UtilizadorTipos.professor).ToList

        ' Every user that is not funcionario is tagged "P", which after the filter means a
        ' teacher. Staff users are tagged "F".
        Dim stipo As String = "P"
        If u.Tipo = Sige3ws36.UtilizadorTipos.funcionario Then
          stipo = "F"
        End If
        L.Add(New DtoUtilizadorSIGE(u.ID, u.ExternalID, u.Processo, u.Nome, u.NContribuinte, u.CardNumber, stipo))

      Next
      Finally
        ' Close can throw on a faulted WCF channel. Abort then releases it without the graceful
        ' shutdown, so cleanup never masks the original outcome.
        Try
          C.Close()
        Catch
          C.Abort()
        End Try
      End Try

      Return L
    End Function

    ''' <summary>
    ''' For each day in the range, the day's existing header for the same user type is soft-deleted,
    ''' a fresh header is created, and that day's accesses are saved as details linked to it.
    ''' Running it again for a day therefore replaces the earlier import for that day and type.
    ''' </summary>
    Public Sub SaveRegistoLogControloAcessos(DiaInicio As Date, DiaFim As Date, BaseURI As String, SoFuncionarios As Boolean, PBar As MilaLia.Core.Shared.ProgressReporter, UtilizadorLOG As String)

      ' Only active, non-deleted staff are loaded. SoFuncionarios also restricts the query to
      ' non-teaching rows (Docente = 'N').
      Dim SQL As String = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & " "
      SQL &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
      SQL &= "WHERE (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " = 1) AND (ISNULL(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ", 0) = 0) "
      If SoFuncionarios Then
        SQL &= "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'N') "
      End If

      Dim DT As DataTable = MilaLia.Core.SQL.Q(SubsonicHelpers.Pessoal, SQL, MilaLia.Core.SQL.EmptyParam)
      ' With no staff, nothing is requested and any existing log rows are left untouched.
      If DT.Rows.Count = 0 Then Exit Sub

      ' The staff CF values are the external IDs the access service is asked about.
      Dim LExternalIDs As List(Of String) = DT.ColumnAsList(Of String)("CF")

      'BUSCAR IDS PONTOS ACESSO
      Dim LPontos As Dictionary(Of Long, String) = New TabelasGeraisService().GetPostosAcessoSige
      ' With no configured access points, the method returns before any request or deletion.
      If LPontos.Count = 0 Then Exit Sub

      Dim LIDsPontos As List(Of Long) = LPontos.Keys.ToList

      Dim r As UnicardRestService.RequestAcessos = New UnicardRestService.RequestAcessos
      r.ExternalIDS = LExternalIDs
      r.De = DiaInicio.Date
      ' The request ends at 23:59:59 on the last day, so the whole last day is fetched.
      r.Ate = New Date(DiaFim.Year, DiaFim.Month, DiaFim.Day, 23, 59, 59)
      r.IDsPontosDeAcesso = LIDsPontos

      ' One request covers the whole range. Its results are split per day in the loop below.
      Dim LAcessos As List(Of UnicardRestService.ApiAcesso) = UnicardRestService.DaAcessos(BaseURI, r)

      ' The tag stored on each header keeps imports for all staff ("D_ND") apart from
      ' non-teaching-only imports ("ND"). The deletion below only touches headers that carry the
      ' same tag.
      Dim TipoUtilizadores As String = "D_ND"
      If SoFuncionarios Then TipoUtilizadores = "ND"

      ' NumDaysDif feeds only the progress display. The loop below runs DateDiff + 1 times, so 1
      ' to 3 March gives a difference of 2 and three days imported, and a single day gives 0
      ' (shown as 1) and one pass.
      Dim NumDaysDif As Long = DateDiff(DateInterval.Day, DiaInicio.Date, DiaFim.Date)
      If NumDaysDif = 0 Then NumDaysDif = 1
      Dim DataInicio As Date = DiaInicio.Date

      If PBar IsNot Nothing Then PBar.SetMinMax(1, NumDaysDif + 1)
      Dim ContDias As Integer = 1
      ' DataInicio is advanced at the end of each pass, so i only counts passes and the current
      ' day comes from DataInicio.
      For i As Long = 0 To DateDiff(DateInterval.Day, DiaInicio.Date, DiaFim.Date)
        ContDias += 1

        'APAGAR REGISTOS DE ACESSOS DO DIA
        Dim uTools As New GLOBAL_.UtilService
        ' Finds the headers that are still active for the current day and tag. These are the ones
        ' this pass replaces.
        SQL = "SELECT " & DALPESSOAL.D_LogCtrAcessoSige.Pk_LogCtrAcessoSigeColumn.QualifiedName & " "
        SQL &= "FROM " & DALPESSOAL.Tables.D_LogCtrAcessoSige & " "
        SQL &= "WHERE (" & DALPESSOAL.D_LogCtrAcessoSige.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & uTools.SQLDateEqual(DALPESSOAL.D_LogCtrAcessoSige.DiaColumn.QualifiedName, "@Dia") & ") "
        SQL &= "AND (" & DALPESSOAL.D_LogCtrAcessoSige.TipoUtilizadoresColumn.QualifiedName & " = @TipoUtilizadores) "

        If PBar IsNot Nothing Then PBar.ReportProgress(ContDias, "A carregar acessos do dia - " & DataInicio.To_ddmmyyyy_ZeroPadded & " (" & ContDias & " de " & NumDaysDif & ")")

        Dim DTRegistos As DataTable = MilaLia.Core.SQL.Q(SubsonicHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("Dia", DataInicio.Date), MilaLia.Core.SQL.Parameter("TipoUtilizadores", TipoUtilizadores))

        ' The old headers are only stamped with DeletedOn and DeletedBy, not removed. Their detail
        ' rows stay in the table, but CheckFaltasPorControloAcesso filters on the header's
        ' DeletedOn, so those details drop out of later checks.
        If DTRegistos.Rows.Count > 0 Then

          Dim LIds As List(Of Integer) = DTRegistos.ColumnAsList(Of Integer)("Pk_LogCtrAcessoSige")
          SQL = "UPDATE " & DALPESSOAL.Tables.D_LogCtrAcessoSige & " SET " & DALPESSOAL.D_LogCtrAcessoSige.DeletedOnColumn.QualifiedName & " = GETDATE(), "
          SQL &= DALPESSOAL.D_LogCtrAcessoSige.DeletedByColumn.QualifiedName & " = @UtilizadorLOG WHERE (" & DALPESSOAL.D_LogCtrAcessoSige.Pk_LogCtrAcessoSigeColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LIds, "") & ") "

          MilaLia.Core.SQL.X(SubsonicHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("UtilizadorLOG", UtilizadorLOG))

        End If

        ' The header is saved even when the service returned no accesses for the day. The detail
        ' rows read rg.Pk_LogCtrAcessoSige after this Save, so the header must be saved before
        ' them.
        Dim rg As New DALPESSOAL.D_LogCtrAcessoSige(0)
        rg.Dia = DataInicio
        rg.TipoUtilizadores = TipoUtilizadores
        rg.Save(UtilizadorLOG)

        ' Only accesses whose timestamp falls on the current day are stored under this header.
        For Each a As UnicardRestService.ApiAcesso In LAcessos.Where(Function(x) x.Data.Date = DataInicio.Date)

          Dim IdPessoal As Integer = 0
          Dim Nome As String = ""
          Dim CF As String = ""
          Dim vCF As Long = 0

          ' A non-numeric external ID leaves vCF at 0. The lookup then searches for CF = 0, and
          ' when nothing matches the detail is saved with Fk_Pessoal 0 and empty name and NIF.
          If IsNumeric(a.UtilizadorExternalID) Then vCF = CLng(a.UtilizadorExternalID)

          Dim RowsP As DataRow() = DT.Select("CF = " & vCF & "")
          If RowsP IsNot Nothing AndAlso RowsP.Count > 0 Then
            ' The first matching staff row supplies the link. Any duplicates with the same CF are
            ' ignored.
            IdPessoal = RowsP(0).Try("PK_Pessoal", 0)
            Nome = RowsP(0).Try("Nome", "")
            CF = RowsP(0).Try("CF", "0")
          End If


          Dim dr As New InovarDal.DALPESSOAL.D_LogCtrAcessoSigeDetail(0)
          dr.Fk_LogCtrAcessoSige = rg.Pk_LogCtrAcessoSige
          dr.Idsige = a.ID
          dr.Dia = a.Data
          dr.Autorizado = a.Autorizado
          dr.Local = a.Local
          dr.PontoAcesso = a.PontoAcesso
          dr.Resultado = a.Resultado
          dr.Sentido = a.Sentido
          dr.UtilizadorExternalID = a.UtilizadorExternalID
          dr.Fk_Pessoal = IdPessoal
          dr.Nome = Nome
          dr.Nif = CF
          ' New details always start untreated.
          dr.RegistoJaTratado = False
          dr.Save(UtilizadorLOG)

        Next

        DataInicio = DataInicio.AddDays(+1)

      Next

    End Sub

    ''' <summary>
    ''' Builds one schedule table per run from H_HorarioPessoal rows and, unless SoFuncionarios is
    ''' set, from teacher timetables. It then loads the imported, authorised accesses for the range
    ''' and has CheckEntradasSaidas evaluate each scheduled person. The result maps each evaluated
    ''' person to their failed time blocks, newest first. A person whose schedule passes every check
    ''' still appears, with an empty list.
    ''' </summary>
    Public Function CheckFaltasPorControloAcesso(DiaInicio As Date, DiaFim As Date, SoFuncionarios As Boolean, UsaProfissional As Boolean,
                                                 anoLetivo As Integer,
                                                 ProfissionalSumariosHoraInicioFim As Boolean, SoAtividadesNaoLetivas As Boolean,
                                                 MinutosTolerancia As Integer, PBar As MilaLia.Core.Shared.ProgressReporter, UtilizadorLOG As String, PontosAcessoIgualASalas As Boolean) As Dictionary(Of DTOListaPessoal, List(Of DTOHorarioDocenteConjunto))

      Dim uTools As New GLOBAL_.UtilService
      Dim DTFalhouConjuntoPorPessoa As New Dictionary(Of DTOListaPessoal, List(Of DTOHorarioDocenteConjunto))
      Dim SQL As String = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & ", "
      SQL &= DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.EmailColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName & " "
      SQL &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
      SQL &= "WHERE (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " = 1) AND (ISNULL(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ", 0) = 0) "
      If SoFuncionarios Then
        SQL &= "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'N') "
      End If

      Dim DT As DataTable = MilaLia.Core.SQL.Q(SubsonicHelpers.Pessoal, SQL, MilaLia.Core.SQL.EmptyParam)
      If DT.Rows.Count = 0 Then Return DTFalhouConjuntoPorPessoa

      Dim L As New List(Of DTOListaPessoal)
      For Each r As DataRow In DT.Rows
        ' Each DTO is built from one row in the staff query. The lookup at the validation loop
        ' finds people by PK_Pessoal in this list.
        L.Add(New DTOListaPessoal(r.Try("PK_Pessoal", 0), r.Try("NumProc", 0), r.Try("Nome", ""), r.Try("Docente", ""), r.Try("CF", "0"), r.Try("Email", ""), "", True, r.Try("EmailInstitucional", ""), False))
      Next

      Dim LIDs As List(Of Integer) = (From x As DTOListaPessoal In L Select x.PK_Pessoal).Distinct.ToList

      SQL = "SELECT " & DALPESSOAL.H_HorarioPessoal.Pk_HorarioPessoalColumn.QualifiedName & ", " & DALPESSOAL.H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.H_HorarioPessoal.DiaColumn.QualifiedName & ", " & DALPESSOAL.H_HorarioPessoal.HoraInicioColumn.QualifiedName & ", "
      ' HoraInicioNumerico turns "08:30" into 830. CheckEntradasSaidas sorts on it, which puts the
      ' day's blocks in time order.
      SQL &= DALPESSOAL.H_HorarioPessoal.HoraTermoColumn.QualifiedName & ", " & DALPESSOAL.H_HorarioPessoal.ObservacoesColumn.QualifiedName & ", CAST(REPLACE(" & DALPESSOAL.H_HorarioPessoal.HoraInicioColumn.QualifiedName & ",':','') AS INT) AS HoraInicioNumerico "
      SQL &= "FROM " & DALPESSOAL.Tables.H_HorarioPessoal & " "
      SQL &= "WHERE (" & DALPESSOAL.H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LIDs, "") & ") AND (" & DALPESSOAL.H_HorarioPessoal.DeletedOnColumn.QualifiedName & " IS NULL) "
      SQL &= "AND (" & uTools.SQLIsBetweenParam(DALPESSOAL.H_HorarioPessoal.DiaColumn.QualifiedName, "DiaInicio", "DiaFim") & ")"

      Dim DTHorarios As DataTable = MilaLia.Core.SQL.Q(SubsonicHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("DiaInicio", DiaInicio.Date), MilaLia.Core.SQL.Parameter("DiaFim", DiaFim.Date))

      'BUSCAR IDS PONTOS ACESSO
      Dim LNomesPontos As New List(Of String)
      ' When PontosAcessoIgualASalas is set, teacher slots are kept only if their room name equals
      ' a configured access point name. If no points are configured the list stays empty and every
      ' teacher slot is skipped. H_HorarioPessoal rows are never filtered this way.
      If PontosAcessoIgualASalas Then
        Dim LPontos As Dictionary(Of Long, String) = New TabelasGeraisService().GetPostosAcessoSige
        If LPontos.Count > 0 Then
          LNomesPontos = LPontos.Values.ToList
        End If
      End If

      ' Teacher timetables are merged in only when teaching staff are included.
      If SoFuncionarios = False Then
        Dim HService As New EnsinoBasico.HorariosService

        SQL = "SELECT " & DALIDENT.Professor.Pk_ProfessorColumn.QualifiedName & ", " & DALIDENT.Professor.NumeroContribuinteColumn.QualifiedName & " "
        SQL &= "FROM " & DALIDENT.Tables.Professor & " "
        SQL &= "WHERE (ISNULL(" & DALIDENT.Professor.ApagadoColumn.QualifiedName & ",0) = 0) "
        ' Teachers come from a separate database and are matched to staff rows by NIF compared as
        ' text.
        Dim DTProfessores As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.IDENT, SQL, MilaLia.Core.SQL.EmptyParam)

        Dim NumProfs As Integer = DTProfessores.Rows.Count
        If PBar IsNot Nothing Then PBar.SetMinMax(1, If(NumProfs = 0, 1, NumProfs) + 4)
        Dim cont As Integer = 1

        ' Staff rows flagged as teachers whose CF is "0" are skipped, because they cannot be
        ' matched to a teacher record.
        Dim RowsDocentes As DataRow() = DT.Select("Docente = 'S'")
        For Each r As DataRow In RowsDocentes
          Dim cfDocente As String = r.Try("CF", "0")
          If cfDocente = "0" Then
            Continue For
          End If

          ' The first teacher record with the same NIF is used. Staff rows with no teacher record
          ' get no timetable.
          Dim RowsP As DataRow() = DTProfessores.Select("NumeroContribuinte = '" & cfDocente & "'")
          If RowsP Is Nothing OrElse RowsP.Count = 0 Then
            Continue For
          End If

          Dim PKProfessor As Integer = RowsP(0).Try("Pk_Professor", 0)
          cont += 1
          If PBar IsNot Nothing Then PBar.ReportProgress(cont, "A carregar horário " & r.Try("Numproc", "0") & " - " & r.Try("Nome", "") & " (" & cont & " de " & NumProfs & ")")

          ' The regular timetable is always loaded. The professional-course timetable is appended
          ' only when UsaProfissional is set, using the given school year and the
          ' ProfissionalSumariosHoraInicioFim option.
          Dim LHorarios As List(Of DTOHorarioDocenteConjunto) = HService.Get_HorarioDocenteConjuntoAgrupado(PKProfessor, DiaInicio.Date, DiaFim.Date)
          If UsaProfissional Then
            LHorarios.AddRange(GLOBAL_.Profissional.ProfissionalHorariosService.Get_HorarioDocenteConjuntoAgrupado(PKProfessor, DiaInicio.Date, DiaFim.Date, anoLetivo, ProfissionalSumariosHoraInicioFim))
          End If

          If SoAtividadesNaoLetivas Then
            ' With SoAtividadesNaoLetivas set, only entries tied to a non-lesson activity survive,
            ' so lessons are not checked.
            LHorarios.RemoveAll(Function(x) x.FK_ActividadeNaoLectiva = 0)
          End If

          For Each dtoH In LHorarios

            If PontosAcessoIgualASalas Then
              If Not LNomesPontos.Contains(dtoH.Sala) Then
                Continue For
              End If
            End If

            ' The label falls back from the discipline name to the Cargo for non-lesson activities
            ' that have one. It lands in the Observacoes column, which CheckEntradasSaidas uses to
            ' merge adjacent slots and to mark accesses already used.
            Dim DisciplinaOuActividadeNaoLectivaCargo As String = dtoH.DisciplinaExtenso
            If dtoH.FK_ActividadeNaoLectiva > 0 AndAlso dtoH.Cargo <> "" Then DisciplinaOuActividadeNaoLectivaCargo = dtoH.Cargo

            ' The values follow the column order of the schedule query: PK, staff FK, day, start,
            ' end, label, numeric start. Timetable rows carry PK -9999 so they are not confused
            ' with stored schedule rows. For example "14:05" gives 1405 for sorting.
            DTHorarios.Rows.Add(-9999, r.Try("Pk_Pessoal", 0), dtoH.Dia.Date, dtoH.HoraInicio, dtoH.HoraTermo, DisciplinaOuActividadeNaoLectivaCargo, CInt(Replace(dtoH.HoraInicio, ":", "")))
          Next

        Next

      End If
      ' With no schedule rows at all there is nothing to compare, so the empty result is returned.
      If DTHorarios.Rows.Count = 0 Then Return DTFalhouConjuntoPorPessoa

      ' Only people with at least one schedule row are evaluated. Staff without a schedule never
      ' appear in the result.
      Dim LFKs As List(Of Integer) = DTHorarios.Distinct("Fk_Pessoal").ToList

      ' Details are joined to their header so the day filter and the header soft-delete both
      ' apply. Only authorised, non-deleted accesses are read. The query filters on every loaded
      ' staff member, not just those with a schedule.
      SQL = "SELECT " & DALPESSOAL.D_LogCtrAcessoSige.DiaColumn.QualifiedName & " AS DiaBase, " & DALPESSOAL.D_LogCtrAcessoSigeDetail.DiaColumn.QualifiedName & " AS DiaDetalhe, " & DALPESSOAL.D_LogCtrAcessoSigeDetail.SentidoColumn.QualifiedName & ", " & DALPESSOAL.D_LogCtrAcessoSigeDetail.Fk_PessoalColumn.QualifiedName & ", "
      ' PicagemJaAnalisada and DisciplinaJaAnalisada start as false and empty. They serve as
      ' working state for this run only and are never written back to the database.
      SQL &= DALPESSOAL.D_LogCtrAcessoSigeDetail.PontoAcessoColumn.QualifiedName & ", CAST(0 AS BIT) AS PicagemJaAnalisada, CAST('' AS VARCHAR(100)) AS DisciplinaJaAnalisada, " & DALPESSOAL.D_LogCtrAcessoSigeDetail.IdsigeColumn.QualifiedName & " "
      SQL &= "FROM " & DALPESSOAL.Tables.D_LogCtrAcessoSigeDetail & " INNER JOIN "
      SQL &= DALPESSOAL.Tables.D_LogCtrAcessoSige & " ON " & DALPESSOAL.D_LogCtrAcessoSigeDetail.Fk_LogCtrAcessoSigeColumn.QualifiedName & " = " & DALPESSOAL.D_LogCtrAcessoSige.Pk_LogCtrAcessoSigeColumn.QualifiedName & " "
      SQL &= "WHERE (" & DALPESSOAL.D_LogCtrAcessoSigeDetail.Fk_PessoalColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LIDs, "") & ") AND (" & DALPESSOAL.D_LogCtrAcessoSigeDetail.AutorizadoColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.D_LogCtrAcessoSigeDetail.DeletedOnColumn.QualifiedName & " IS NULL) AND "
      SQL &= "(" & DALPESSOAL.D_LogCtrAcessoSige.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & uTools.SQLIsBetweenParam(DALPESSOAL.D_LogCtrAcessoSige.DiaColumn.QualifiedName, "DiaInicio", "DiaFim") & ") "

      Dim DTDetail As DataTable = MilaLia.Core.SQL.Q(SubsonicHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("DiaInicio", DiaInicio.Date), MilaLia.Core.SQL.Parameter("DiaFim", DiaFim.Date))
      ' The two computed columns are made writable because CheckEntradasSaidas assigns them when
      ' an entry or exit is accepted.
      DTDetail.Columns("PicagemJaAnalisada").ReadOnly = False
      DTDetail.Columns("DisciplinaJaAnalisada").ReadOnly = False

      Dim NumLFKs As Integer = LFKs.Count
      If PBar IsNot Nothing Then PBar.SetMinMax(1, If(NumLFKs = 0, 1, NumLFKs) + 4)
      Dim Cont1 As Integer = 1

      For Each FK As Integer In LFKs

        Dim LDatasFalhou As New List(Of DTOHorarioDocenteConjunto)

        Cont1 += 1
        Dim F As Integer = FK
        ' F is a local copy used by the lambda. Every schedule FK is a PK_Pessoal taken from L,
        ' because both schedule sources are keyed by those staff rows.
        Dim DTORow As DTOListaPessoal = L.FirstOrDefault(Function(x) x.PK_Pessoal = F)
        If PBar IsNot Nothing Then PBar.ReportProgress(Cont1, "A validar acessos " & DTORow.NumProcesso & " - " & DTORow.Nome & " (" & Cont1 & " de " & NumLFKs & ")")
        'LISTA DE REGISTOS QUE FALHARAM
        CheckEntradasSaidas(DTHorarios, FK, DTDetail, MinutosTolerancia, LDatasFalhou)
        ' Each person is added once, with their failed blocks sorted by start date, newest first.
        If Not DTFalhouConjuntoPorPessoa.ContainsKey(DTORow) Then
          DTFalhouConjuntoPorPessoa.Add(DTORow, LDatasFalhou.OrderByDescending(Function(x) x.DataInicio).ToList)
        End If

      Next

      Return DTFalhouConjuntoPorPessoa
    End Function

    ''' <summary>
    ''' Handles one person. It collects the days that appear in their schedule, merges that day's
    ''' slots that share a label into continuous blocks, and for each block looks for an entry and
    ''' an exit among the accesses. Blocks that fail the tolerance checks are appended to
    ''' LDatasFalhou, unless the same outcome is already stored as handled. Blocks that pass mark
    ''' the accesses they used in DTAcessos, and those marks persist for later blocks in the same
    ''' run.
    ''' </summary>
    Private Sub CheckEntradasSaidas(DTHorarios As DataTable, FKPessoal As Integer, DTAcessos As DataTable,
                                    MinutosTolerancia As Integer,
                                    LDatasFalhou As List(Of DTOHorarioDocenteConjunto))

      Dim ParamPessoal As Integer = FKPessoal

      'CHECK DIAS HORARIO BASE
      Dim LDias As New List(Of Date)
      ' Schedule rows are ordered by start time so a block exists before its continuation is seen.
      ' Accesses are ordered by time so the first entries and exits of the day come first.
      Dim RowsH As DataRow() = DTHorarios.Select("FK_Pessoal = " & ParamPessoal & "", "HoraInicioNumerico ASC")
      Dim RowsA As DataRow() = DTAcessos.Select("FK_Pessoal = " & ParamPessoal & "", "DiaDetalhe ASC")
      ' Distinct schedule days are kept in order of first appearance. A missing Dia falls back to
      ' 1 January 1900.
      For Each r As DataRow In RowsH
        Dim d As Date = r.Try("Dia", New Date(1900, 1, 1)).Date
        If Not LDias.Contains(d) Then
          LDias.Add(d)
        End If
      Next

      'CHECK PICAGENS POR DIA
      For Each DiaCheck As Date In LDias

        Dim L As New List(Of HorasInicioFim)

        'BUSCAR REGISTOS JÁ TRATADOS DO DIA
        Dim LRegsTratados As List(Of Tuple(Of Integer, Date, String, String, String)) = GetRegistosTratadosLogControloAcessos(DiaCheck.Date)

        For Each r As DataRow In RowsH

          Dim DiaBase As Date = r.Try("Dia", New Date(1900, 1, 1)).Date
          If DiaBase <> DiaCheck Then Continue For

          Dim HoraInicio As String = r.Try("HoraInicio", "")
          Dim HoraTermo As String = r.Try("HoraTermo", "")
          ' Start and end times are expected in "HH:MM" form. The first two and last two
          ' characters become hour and minute, so "08:30" gives 08:30 on the schedule day.
          Dim HoraInicioCompleto As New Date(DiaBase.Year, DiaBase.Month, DiaBase.Day, Left(HoraInicio, 2), Right(HoraInicio, 2), 0)
          Dim Disciplina As String = r.Try("Observacoes", "")

          'CRIAR CONJUNTO ENTRADA/SAIDA
          Dim dtoH As New DTOHorarioDocenteConjunto(r.Try("PK_HorarioPessoal", 0), r.Try("Dia", New Date(1900, 1, 1)).Date, r.Try("HoraInicio", ""),
                                         r.Try("HoraTermo", ""), -1, "",
                                         ParamPessoal, 0, 0, 0, 0, 0, Disciplina, "", 0, 0, Disciplina, "", "", 0, "", 0)

          ' A slot that begins exactly when an existing block with the same label ends extends
          ' that block instead of starting a new one.
          If L.Count = 0 Then
            L.Add(New HorasInicioFim(HoraInicioCompleto, HoraInicio, HoraTermo, dtoH))
          Else
            Dim TemHoraTermo As HorasInicioFim = L.FirstOrDefault(Function(x) x._HoraFim = HoraInicio AndAlso x._dtoH.Disciplina = Disciplina)
            If TemHoraTermo IsNot Nothing Then
              TemHoraTermo._HoraFim = HoraTermo
              TemHoraTermo._dtoH.HoraTermo = HoraTermo
            Else

              ' A gap of 5 minutes, then 10, between blocks with the same label is also bridged.
              ' For example 08:30–09:20 followed by 09:30–10:20: 09:30 minus 5 is 09:25 and
              ' matches nothing, while minus 10 is 09:20 and matches, giving a single block from
              ' 08:30 to 10:20.
              For Each MinutosTest As Integer In {5, 10}
                Dim DataTestMenos5 As Date = HoraInicioCompleto.AddMinutes(-1 * MinutosTest)
                Dim vHora As Integer = DataTestMenos5.Hour
                Dim vMinuto As Integer = DataTestMenos5.Minute
                ' The candidate end time is zero-padded into "HH:MM" so it compares as text with
                ' the stored end times.
                Dim HoraTRMenosMinutos As String = If(vHora < 10, "0", "") & vHora & ":" & If(vMinuto < 10, "0", "") & vMinuto
                TemHoraTermo = L.FirstOrDefault(Function(x) x._HoraFim = HoraTRMenosMinutos AndAlso x._dtoH.Disciplina = Disciplina)
                If TemHoraTermo IsNot Nothing Then
                  Exit For
                End If
              Next

              If TemHoraTermo IsNot Nothing Then
                TemHoraTermo._HoraFim = HoraTermo
                TemHoraTermo._dtoH.HoraTermo = HoraTermo
              Else
                L.Add(New HorasInicioFim(HoraInicioCompleto, HoraInicio, HoraTermo, dtoH))
              End If
            End If
          End If

        Next

        ' Blocks are processed in start order, so earlier blocks claim accesses before later
        ' blocks with the same label.
        For Each dtoH As HorasInicioFim In L.OrderBy(Function(x) x._DiaCompleto)

          Dim DataDTInicio As New Date(DiaCheck.Year, DiaCheck.Month, DiaCheck.Day, Left(dtoH._HoraInicio, 2), Right(dtoH._HoraInicio, 2), 0)
          Dim DataDTFim As New Date(DiaCheck.Year, DiaCheck.Month, DiaCheck.Day, Left(dtoH._HoraFim, 2), Right(dtoH._HoraFim, 2), 0)
          Dim PrimeiraEntradaOk As Boolean = False
          Dim SegundaEntradaOk As Boolean = False
          Dim UltimaSaidaOk As Boolean = False
          ' The 1900-01-01 sentinel means "not found yet". It produces a very large deviation
          ' below, so a block with no entry or no exit fails.
          Dim EntradaTratada As Date = (New Date(1900, 1, 1)).Date
          Dim Saida As Date = (New Date(1900, 1, 1)).Date
          Dim PontoEntrada As String = ""
          Dim PontoSaida As String = ""
          Dim PontoAlertaSentidos As String = ""
          Dim PontoReferencia As String = ""
          Dim DesvioInicio As Long
          Dim DesvioFIM As Long

          'ENTRADA
          'POSTERIORMENTE SOFRE UMA VALIDAÇÃO PARA VER SE A HORA ESTÁ DENTRO DA GRELHA DE TOLERÂNCIA SE NÃO FICA REGISTADO
          'PARA PODER GERAR UMA FALTA DE ENTRADA E/OU SAÍDA
          For Each r As DataRow In RowsA

            Dim DiaBase As Date = r.Try("DiaBase", New Date(1900, 1, 1)).Date
            If DiaBase <> DiaCheck Then Continue For

            Dim PontoAcesso As String = r.Try("PontoAcesso", "")
            ' The first access point seen for the block becomes the reference, and accesses at any
            ' other point are ignored for this block. For example, if the first access is at point
            ' A, a later exit at point B is not considered.
            If PontoReferencia = "" Then
              PontoReferencia = PontoAcesso
            Else
              If PontoReferencia <> PontoAcesso Then
                Continue For
              End If
            End If

            Dim DiaDetalhe As Date = r.Try("DiaDetalhe", New Date(1900, 1, 1, 0, 0, 0))
            ' An access already used by a passing block with the same label is skipped. One used
            ' under a different label can still serve this block.
            If r.Try("PicagemJaAnalisada", 0) <> 0 Then
              Dim Disciplina As String = r.Try("DisciplinaJaAnalisada", "")
              If Disciplina = dtoH._dtoH.Disciplina Then
                Continue For
              End If
            End If

            ' Direction is compared in upper case. Values other than "ENTRADA" and "SAÍDA" only
            ' set a warning text and never count as an entry or exit.
            Select Case UCase(r.Try("Sentido", ""))
              Case "ENTRADA"

                ' While the held entry is at or before the block start, each later entry replaces
                ' it. Once the held entry is after the start, an entry replaces it only if it is
                ' at or before the start or within the tolerance around it. Example: start 08:30
                ' with entries at 08:20 and 08:28 gives 08:28.
                If EntradaTratada.Date = New Date(1900, 1, 1).Date Then EntradaTratada = DiaDetalhe

                If EntradaTratada <= DataDTInicio Then 'apanha o primeiro registo válido de entrada

                  EntradaTratada = DiaDetalhe  'agarra primeira picagem do dia
                Else
                  If DiaDetalhe <= DataDTInicio Then
                    EntradaTratada = DiaDetalhe
                  ElseIf DiaDetalhe.IsBetween(DataDTInicio.AddMinutes(-1 * MinutosTolerancia), DataDTInicio.AddMinutes(MinutosTolerancia)) Then
                    EntradaTratada = DiaDetalhe
                  Else
                    ' A later entry outside the tolerance is not taken. Only the first such entry
                    ' is noted in the text, and only so it can be shown if the block fails.
                    If DiaDetalhe > DataDTInicio Then
                      If Not SegundaEntradaOk Then
                        PontoEntrada = r.Try("PontoAcesso", "") & " - " & FormatCamposHoras(DiaDetalhe.Hour) & ":" & FormatCamposHoras(DiaDetalhe.Minute) & ":" & FormatCamposHoras(DiaDetalhe.Second)
                        SegundaEntradaOk = True
                      End If
                    End If
                    Continue For
                  End If
                End If
                PontoEntrada = r.Try("PontoAcesso", "") & " - " & FormatCamposHoras(EntradaTratada.Hour) & ":" & FormatCamposHoras(EntradaTratada.Minute) & ":" & FormatCamposHoras(EntradaTratada.Second)
              Case "SAÍDA"

                ' Exits are considered only until a final one is chosen. The held exit is replaced
                ' while it is unset or earlier than the chosen entry. It becomes final once it is
                ' at or after the block end.
                If Not UltimaSaidaOk Then

                  If Saida.Date = New Date(1900, 1, 1).Date OrElse Saida < EntradaTratada Then
                    Saida = DiaDetalhe
                  End If

                  If Saida >= DataDTFim Then
                    Saida = DiaDetalhe
                    UltimaSaidaOk = True
                    PontoSaida = r.Try("PontoAcesso", "") & " - " & FormatCamposHoras(Saida.Hour) & ":" & FormatCamposHoras(Saida.Minute) & ":" & FormatCamposHoras(Saida.Second)
                  Else
                    ' An exit after the block end sets the text and ends the search, but Saida
                    ' keeps the earlier value. Example, end 10:20: exits at 10:00 and 10:25 leave
                    ' Saida at 10:00, DesvioFIM at 20, and the text at 10:25.
                    If DiaDetalhe > DataDTFim Then
                      If Not UltimaSaidaOk Then
                        PontoSaida = r.Try("PontoAcesso", "") & " - " & FormatCamposHoras(DiaDetalhe.Hour) & ":" & FormatCamposHoras(DiaDetalhe.Minute) & ":" & FormatCamposHoras(DiaDetalhe.Second)
                        UltimaSaidaOk = True
                      End If
                    Else
                      If Not UltimaSaidaOk Then
                        PontoSaida = r.Try("PontoAcesso", "") & " - " & FormatCamposHoras(DiaDetalhe.Hour) & ":" & FormatCamposHoras(DiaDetalhe.Minute) & ":" & FormatCamposHoras(DiaDetalhe.Second)
                      End If
                    End If
                  End If
                End If

              Case Else
                PontoAlertaSentidos = r.Try("PontoAcesso", "") & " - Sentido " & r.Try("Sentido", "")
            End Select
          Next

          ' DateDiff returns the schedule time minus the access time in minutes. A positive
          ' DesvioInicio means an early arrival, a positive DesvioFIM an early departure.
          DesvioInicio = DateDiff(DateInterval.Minute, EntradaTratada, DataDTInicio)
          DesvioFIM = DateDiff(DateInterval.Minute, Saida, DataDTFim)
          ' The entry must fall within the tolerance on either side of the start. The exit fails
          ' only when it is more than the tolerance before the end, so a late departure never
          ' fails. With a tolerance of 10 and a start at 08:30, an entry at 08:15 gives 15 and
          ' fails.
          If Not (DesvioInicio >= (-1 * MinutosTolerancia) AndAlso DesvioInicio <= MinutosTolerancia) OrElse DesvioFIM > MinutosTolerancia Then 'falta de entrada e/ou saída
            'SOMENTE REGISTOS QUE FALHARAM
            If PontoEntrada = "" AndAlso PontoSaida = "" AndAlso PontoAlertaSentidos <> "" Then
              dtoH._dtoH.GrupoApoio = PontoAlertaSentidos & "##**" & PontoAlertaSentidos
            Else
              dtoH._dtoH.GrupoApoio = PontoEntrada & "##**" & PontoSaida
            End If
            ' _HoraInicio is rewritten as the "HH:MM - HH:MM" range so it compares with the stored
            ' handled records.
            dtoH._HoraInicio = dtoH._dtoH.HoraInicio & " - " & dtoH._dtoH.HoraTermo
            Dim S() As String = Split(dtoH._dtoH.GrupoApoio, "##**")

            ' A failure that matches a handled record on person, day, range, entry text and exit
            ' text is skipped, so outcomes already dealt with are not reported again.
            Dim GetTuple As Boolean = LRegsTratados.Exists(
              Function(x)
                Return x.Item1 = ParamPessoal AndAlso x.Item2 = DiaCheck.Date AndAlso
                       x.Item3 = dtoH._HoraInicio AndAlso x.Item4 = S(0) AndAlso x.Item5 = S(1)
              End Function
            )

            If GetTuple Then
              Continue For
            Else
              AddRegistoFalhou(LDatasFalhou, dtoH._dtoH)
            End If

          Else

            ' Accesses whose timestamp and direction equal the chosen entry or exit are marked
            ' with this block's label. Later blocks with the same label then skip them.
            For Each r As DataRow In RowsA

              Dim DiaDetalhe As Date = r.Try("DiaDetalhe", New Date(1900, 1, 1, 0, 0, 0))
              If DiaDetalhe = EntradaTratada AndAlso UCase(r.Try("Sentido", "")) = "ENTRADA" Then
                r("PicagemJaAnalisada") = True
                r("DisciplinaJaAnalisada") = dtoH._dtoH.Disciplina
              End If

              If DiaDetalhe = Saida AndAlso UCase(r.Try("Sentido", "")) = "SAÍDA" Then
                r("PicagemJaAnalisada") = True
                r("DisciplinaJaAnalisada") = dtoH._dtoH.Disciplina
              End If

            Next

          End If
        Next

      Next

    End Sub

    ''' <summary>
    ''' Returns the non-teaching, export-enabled staff accesses in the range that have not yet been
    ''' validated, and logs each returned access as sent along with step timings. Early returns
    ''' inside the Try skip both logs. On an exception the list is cleared, so nothing is logged as
    ''' sent and the caller receives the message with an empty list.
    ''' </summary>
    Public Function GetControloAcessosSIGE_SIGA(DiaInicio As Date, DiaFim As Date) As ValidationResult(Of List(Of DtoPicagemAcessoSIGE))

      Dim L As New List(Of DtoPicagemAcessoSIGE)

      Dim OK As Boolean = True
      Dim Msg As String = ""

      'LOG TEMPOS SYNC
      Dim TimerAp = New Stopwatch
      Dim vReadLOGcreate, vReadLOGgetRegs As Double

      Try

        ' DateDiff by month counts month boundaries crossed. 31 January to 1 March gives 2 and is
        ' rejected, while 1 January to 28 February gives 1 and is accepted.
        If DateDiff(DateInterval.Month, DiaInicio.Date, DiaFim.Date) > 1 Then
          Return ValidationResult(Of List(Of DtoPicagemAcessoSIGE)).NotValidResult("O intevalo de datas não pode ser superior a 1 mês", L)
        End If

        TimerAp.Start()

        Dim UrlSigeController As String = ""

        ' GROUP BY collapses identical URLs, and the first row is used. The EnsinoBasico
        ' configuration is read only when this value is empty.
        Dim sql As String = "SELECT " & DALPESSOAL.Config.PortalUnicardSIGEColumn.QualifiedName & " "
        sql &= "FROM " & DALPESSOAL.Tables.Config & " "
        sql &= "GROUP BY " & DALPESSOAL.Config.PortalUnicardSIGEColumn.QualifiedName & " "
        Dim DTConfig As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.SIGE, sql, MilaLia.Core.SQL.EmptyParam)
        If DTConfig.Rows.Count > 0 Then
          UrlSigeController = DTConfig.Rows(0).Try("PortalUnicardSIGE", "")
        End If

        If Trim(UrlSigeController) = "" Then
          sql = "SELECT " & DALENSINOBASICO.Configuracao.URLSigeColumn.QualifiedName & " "
          sql &= "FROM " & DALENSINOBASICO.Tables.Configuracao & " "
          sql &= "GROUP BY " & DALENSINOBASICO.Configuracao.URLSigeColumn.QualifiedName & " "
          Dim DTConfig1 As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.EBasico, sql, MilaLia.Core.SQL.EmptyParam)
          If DTConfig1.Rows.Count > 0 Then
            UrlSigeController = DTConfig1.Rows(0).Try("URLSige", "")
          End If
        End If

        If Trim(UrlSigeController) = "" Then
          Return ValidationResult(Of List(Of DtoPicagemAcessoSIGE)).NotValidResult("Não existe ligação ao SIGE", L)
        End If

        ' The base URL is normalised to end in "magic/" with exactly one slash before it. "base"
        ' and "base/" both become "base/magic/".
        If Not UrlSigeController.EndsWith("magic/") Then
          If UrlSigeController.EndsWith("/") Then
            UrlSigeController &= "magic/"
          Else
            UrlSigeController &= "/magic/"
          End If
        End If

        'FUNCIONÁRIOS A ENVIAR
        sql = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & " "
        sql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
        sql &= "WHERE (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " = 1) AND (ISNULL(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ", 0) = 0) "
        ' Besides the usual active and non-deleted filter, only non-teaching staff with the export
        ' flag set are included.
        sql &= "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'N') AND (ISNULL(" & DALPESSOAL.Pessoal.ExportaDadosSIGAColumn.QualifiedName & ", 0) <> 0) "
        Dim DTFunc As DataTable = MilaLia.Core.SQL.Q(SubsonicHelpers.Pessoal, sql, MilaLia.Core.SQL.EmptyParam)
        If DTFunc.Rows.Count = 0 Then Return ValidationResult(Of List(Of DtoPicagemAcessoSIGE)).NotValidResult("Não existem funcionários a enviar", L)

        Dim LCFs As List(Of String) = DTFunc.ColumnAsList(Of String)("CF")

        'CARREGA IDS VALIDADOS
        Dim LIdsValidadosSIGA As List(Of Long) = getIDsAcessosSIGE_SIGA_JaValidados(DiaInicio.Date, DiaFim.Date)

        'BUSCAR IDS PONTOS ACESSO
        Dim LPontos As Dictionary(Of Long, String) = New TabelasGeraisService().GetPostosAcessoSige
        If LPontos.Count = 0 Then Return ValidationResult(Of List(Of DtoPicagemAcessoSIGE)).NotValidResult("Não configurou os postos de controlo das picagens", L)
        Dim LIDsPontos As List(Of Long) = LPontos.Keys.ToList

        Dim r As UnicardRestService.RequestAcessos = New UnicardRestService.RequestAcessos
        r.ExternalIDS = LCFs
        r.De = DiaInicio.Date
        r.Ate = New Date(DiaFim.Year, DiaFim.Month, DiaFim.Day, 23, 59, 59)
        r.IDsPontosDeAcesso = LIDsPontos

        'QUERYS
        TimerAp.Stop()
        ' Elapsed milliseconds become seconds, and the stopwatch is reset so each logged step is
        ' timed on its own.
        vReadLOGcreate = TimerAp.ElapsedMilliseconds / 1000
        SaveLogTempos("Querys", vReadLOGcreate.ToString, "INOVAR +AZ ENDPOINT")
        TimerAp.Reset()

        TimerAp.Start()
        'REQUEST
        Dim LAcessos As List(Of UnicardRestService.ApiAcesso) = UnicardRestService.DaAcessos(UrlSigeController, r)

        TimerAp.Stop()
        vReadLOGgetRegs = TimerAp.ElapsedMilliseconds / 1000
        SaveLogTempos("Request", vReadLOGgetRegs.ToString, "INOVAR +AZ ENDPOINT")
        TimerAp.Reset()

        TimerAp.Start()
        'PROCESSAMENTO
        For Each a As UnicardRestService.ApiAcesso In LAcessos

          ' Accesses already confirmed by an earlier UpdateLogEnvioAcessosSIGE_SIGA call are left
          ' out. Accesses sent but not yet validated are returned again and logged again.
          If LIdsValidadosSIGA.Contains(a.ID) Then Continue For

          Dim Nif As String = ""
          Dim vCF As Long = 0

          ' The NIF is filled only when the external ID is numeric and matches a selected staff
          ' CF. Otherwise the access is still returned, with an empty NIF.
          If IsNumeric(a.UtilizadorExternalID) Then vCF = CLng(a.UtilizadorExternalID)

          Dim Rows As DataRow() = DTFunc.Select("CF = " & vCF & "")
          If Rows IsNot Nothing AndAlso Rows.Count > 0 Then
            Nif = Rows(0).Try("CF", "0")
          End If

          L.Add(New DtoPicagemAcessoSIGE(a.ID, Nif, a.Data, a.PontoAcesso, a.Resultado, a.Sentido, a.CodigoEscolaMISI))

        Next

        ' This return also skips the send log and the final timings.
        If L.Count = 0 Then Return ValidationResult(Of List(Of DtoPicagemAcessoSIGE)).NotValidResult("Não existem picagens novas a enviar", L)

      Catch ex As Exception
        OK = False
        Msg = ex.ToString
        L.Clear()
      End Try

      ' Every returned access is stored with FKSIGEValidadoSIGA 0. It stays eligible for export
      ' until UpdateLogEnvioAcessosSIGE_SIGA sets that field.
      SaveLogEnvioAcessosSIGE_SIGA(L, "INOVAR +AZ ENDPOINT")

      TimerAp.Stop()
      Dim VReadLOGsyncDB As Double = TimerAp.ElapsedMilliseconds / 1000
      SaveLogTempos("Sync", VReadLOGsyncDB.ToString, "INOVAR +AZ ENDPOINT")
      SaveLogTempos("Sucess", OK.ToString, "INOVAR +AZ ENDPOINT")

      If OK Then
        Return ValidationResult(Of List(Of DtoPicagemAcessoSIGE)).ValidResult(L)
      Else
        Return ValidationResult(Of List(Of DtoPicagemAcessoSIGE)).NotValidResult(Msg, L)
      End If

    End Function

    ''' <summary>
    ''' Deletes send-log rows older than twelve months in batches of up to 1000 rows, for at most
    ''' ten batches (10,000 rows) per call. Any error ends the run and is written to the general log
    ''' instead of being thrown.
    ''' </summary>
    Public Sub LimpaRegistosAntigos()
      Dim DataBase As Date
      Dim DataLimite As Date
      Try

        Dim sql As String

        DataBase = Date.Now
        ' For example, run on 15 June, the cutoff is midnight of 15 June of the previous year, and
        ' only rows strictly earlier are removed.
        DataBase = DateAdd(DateInterval.Month, -12, DataBase.Date)
        DataLimite = DataBase.Date

        For i As Integer = 1 To 10

          ' Each batch takes the highest keys among the expired rows. The loop stops early once a
          ' query returns none.
          sql = "SELECT TOP(1000) PK_LogCtrAcessoEnvioSIGA FROM D_LogCtrAcessoEnvioSIGA WHERE (DiaHora < '" & DataLimite.ToSqlDate & "') order by PK_LogCtrAcessoEnvioSIGA DESC "
          Dim DT As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.SIGE, sql, MilaLia.Core.SQL.EmptyParam)
          If DT.Rows.Count = 0 Then Exit For

          Dim LIDS As List(Of Integer) = DT.ColumnAsList(Of Integer)("PK_LogCtrAcessoEnvioSIGA")
          If LIDS.Count = 0 Then Exit For

          sql = "DELETE FROM D_LogCtrAcessoEnvioSIGA WHERE (PK_LogCtrAcessoEnvioSIGA IN " & GLOBAL_.UtilService.BuildIN(LIDS, "") & ")"
          MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.SIGE, sql, MilaLia.Core.SQL.EmptyParam)

        Next

      Catch ex As Exception
        Dim ts As New TabelasGeraisService
        ts.SaveRegistoLOG(Date.Now.Year, "ERRO LIMPAR REGISTOS D_LogCtrAcessoEnvioSIGA", ex.ToString, Nothing, "INOVAR +AZ ENDPOINT")
      End Try
    End Sub

    ''' <summary>
    ''' Writes one D_Log row of type LOG_TEMPOS_SYNC_ASSIDUIDADE_SIGE whose text combines the step
    ''' name and its seconds. User is passed to Save.
    ''' </summary>
    Private Sub SaveLogTempos(Stepp As String, ElapsedSeconds As String, User As String)

      Dim logtempos = New DALPESSOAL.D_Log(0) With {
          .RegistoLOG = "Step - > " & Stepp & " ElapsedSeconds - > " & ElapsedSeconds,
          .TipoLOG = "LOG_TEMPOS_SYNC_ASSIDUIDADE_SIGE"
          }
      logtempos.Save(User)

    End Sub

    ''' <summary>
    ''' Writes one send-log row per access. Ano comes from the access time, which is what the year
    ''' filter in getIDsAcessosSIGE_SIGA_JaValidados relies on.
    ''' </summary>
    Private Sub SaveLogEnvioAcessosSIGE_SIGA(LPicagens As List(Of DtoPicagemAcessoSIGE), User As String)
      For Each p In LPicagens

        Dim DB As New DALPESSOAL.D_LogCtrAcessoEnvioSIGA(0)
        DB.Ano = p.diahora.Year
        DB.FKSIGEEnviado = p.idpicagem
        DB.FKSIGEValidadoSIGA = 0
        DB.Nif = p.nif
        DB.DiaHora = p.diahora
        DB.PontoAcesso = p.pontodeacesso
        DB.Resultado = p.estadodoacesso
        DB.Sentido = p.sentidodoacesso
        DB.CodEscolaMisi = p.codigoescolamisi
        DB.Save(User)

      Next
    End Sub

    ''' <summary>
    ''' For each ID, loads the send-log row whose FKSIGEEnviado equals it and, if found, copies the
    ''' ID into FKSIGEValidadoSIGA. Unknown IDs are ignored. The first exception stops the loop and
    ''' returns a failed result, while earlier saves remain in place.
    ''' </summary>
    Public Function UpdateLogEnvioAcessosSIGE_SIGA(LIdsValidadosSIGA As List(Of Long), User As String) As ValidationResult
      Try
        For Each idv In LIdsValidadosSIGA
          Dim DB As New DALPESSOAL.D_LogCtrAcessoEnvioSIGA(DALPESSOAL.D_LogCtrAcessoEnvioSIGA.Columns.FKSIGEEnviado, idv)
          If DB.IsNew = False Then
            DB.FKSIGEValidadoSIGA = idv
            DB.Save(User)
          End If
        Next
        Return New ValidationResult(True, "")
      Catch ex As Exception
        Return New ValidationResult(False, ex.ToString)
      End Try
    End Function

    Private Function getIDsAcessosSIGE_SIGA_JaValidados(DataInicio As Date, DataFim As Date) As List(Of Long)
      ' A range inside one year queries a single year. A range crossing New Year, such as 20
      ' December to 10 January, queries both years.
      Dim LAnos As List(Of Integer) = {DataInicio.Year}.ToList
      If DataInicio.Year <> DataFim.Year Then
        LAnos.Add(DataFim.Year)
      End If
      'VERIFICAR SE JÁ FOI VALIDADO ESSE ID
      Dim sql As String = "SELECT " & DALPESSOAL.D_LogCtrAcessoEnvioSIGA.FKSIGEValidadoSIGAColumn.QualifiedName & " "
      sql &= "FROM " & DALPESSOAL.Tables.D_LogCtrAcessoEnvioSIGA & " "
      ' Any row with a positive FKSIGEValidadoSIGA in those years counts, even if its access time
      ' falls outside the requested dates.
      sql &= "WHERE (" & DALPESSOAL.D_LogCtrAcessoEnvioSIGA.FKSIGEValidadoSIGAColumn.QualifiedName & " > 0) AND (" & DALPESSOAL.D_LogCtrAcessoEnvioSIGA.AnoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LAnos, "") & ") "
      Dim DT As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.SIGE, sql, MilaLia.Core.SQL.EmptyParam)
      If DT.Rows.Count > 0 Then
        Return DT.ColumnAsList(Of Long)("FKSIGEValidadoSIGA").ToList
      End If
      Return New List(Of Long)
    End Function


  End Class

End Namespace
