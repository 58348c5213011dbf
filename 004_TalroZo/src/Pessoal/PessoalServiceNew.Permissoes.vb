' Reads and writes staff records and per-user extra permissions, and matches staff to teacher user
' links. Every query is built from the generated DAL column names and run through SQL.Q. One group
' of methods lists deleted staff, using the deletion log to show when and by whom each was
' deleted. A second group reads and replaces extra permission rows for a staff/user pair, using
' soft deletes. A third lists active staff next to the teacher user links held in the Ident
' database, then applies the chosen links and returns the ones that failed. The methods share no
' state; each opens its own queries.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports System.IO
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports System.Web
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores
Imports InovarDal.ServiceDataModel
Imports System.Text.RegularExpressions
Imports TalroZo.DALDTOsContrato


Namespace Pessoal

    Partial Public Class PessoalServiceNew

        ''' <summary>
        ''' Builds one DTO per deleted staff member, adding the deletion date/time and user found in
        ''' the deletion log.
        ''' </summary>
        Public Function GetListaPessoalApagado() As List(Of DTODadosFuncIdentificacao)
            Dim lista As New List(Of DTODadosFuncIdentificacao)
            Dim strsql As String = ""
            strsql = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & _
                     DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
            strsql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
            ' ISNULL makes a null Deleted count as not deleted, so only rows with a non-zero flag
            ' are listed.
            strsql &= "WHERE (ISNULL(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ", 0) <> 0) "
            ' A row is excluded if either its creator or its last modifier starts with the literal
            ' prefix; both columns must fail the match for the row to stay.
            strsql &= "AND (" & DALPESSOAL.Pessoal.CreatedByColumn.QualifiedName & " NOT LIKE 'I.IGEFE - %') AND (" & DALPESSOAL.Pessoal.ModifiedByColumn.QualifiedName & " NOT LIKE 'I.IGEFE - %') "
            strsql &= "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName
            Dim dtTodos As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strsql, SQL.EmptyParam)

            Dim strsqlLOG As String = ""
            ' All deletion log rows are loaded in one query, so the loop below filters them in
            ' memory instead of querying once per staff member.
            strsqlLOG = "SELECT " & DALPESSOAL.D_Log.RegistoLOGColumn.QualifiedName & ", " & DALPESSOAL.D_Log.CreatedOnColumn.QualifiedName & ", " & DALPESSOAL.D_Log.CreatedByColumn.QualifiedName & " "
            strsqlLOG &= "FROM " & DALPESSOAL.Tables.D_Log & " "
            strsqlLOG &= "WHERE (" & DALPESSOAL.D_Log.TipoLOGColumn.QualifiedName & " = 'APAGOU FUNCIONARIO') "
            ' The log is ordered newest first, and the loop takes the first row that Select
            ' returns.
            strsqlLOG &= "ORDER BY " & DALPESSOAL.D_Log.CreatedOnColumn.QualifiedName & " DESC"
            Dim dtDLOGs As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strsqlLOG, SQL.EmptyParam)

            For Each r As DataRow In dtTodos.Rows
                Dim FKpessoal As Integer = DataRows.Try(r, "PK_Pessoal", 0)
                Dim DataHoraDestruicao As String = ""

                ' The space before % anchors the id, so PK 12 matches "Apagou o Funcionário PK:12
                ' ..." but not "Apagou o Funcionário PK:123 ...".
                Dim filtro As String = "RegistoLOG LIKE 'Apagou o Funcionário PK:" & FKpessoal & " %'"
                Dim drw As DataRow() = dtDLOGs.Select(filtro)
                ' Select returns an empty array when nothing matches; DataHoraDestruicao then
                ' stays "" for that staff member.
                If Not drw Is Nothing Then
                    If drw.Count > 0 Then
                        ' The text has the form "date-time / user"; a missing CreatedOn falls back
                        ' to 1 January 1900 and a missing user to "".
                        DataHoraDestruicao = Dates.To_ddmmyyyyhhmmss(DataRows.Try(Of Date)(drw(0), "CreatedOn", New Date(1900, 1, 1))) & " / " & DataRows.Try(Of String)(drw(0), "CreatedBy", "")
                    End If
                End If
                ' Only the key, process number, name, Docente and deletion text come from data;
                ' every other constructor argument is a fixed blank, zero or False.
                lista.Add(New DTODadosFuncIdentificacao(FKpessoal, DataRows.Try(r, "NumProc", 0), "", "", DataRows.Try(Of String)(r, "Nome", ""), "", DataRows.Try(Of String)(r, "Docente", ""), "", 0, 0, "", "", "", False, 0, 0, 0, 0, 0, "", 0, "", "", "", 0, 0, DataHoraDestruicao, False, "", "", "", "", "", False, False, 0, "", ""))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Returns False when the pair has no live permission row; otherwise returns the flag of
        ''' the first row.
        ''' </summary>
        Public Function CheckUtilizadorComPermissaoApagarFaltasComVenc(FKPessoal As Integer, FKUtilizador As Integer) As Boolean
            Dim strsql As String = ""
            strsql = "SELECT " & DALPESSOAL.PermissoesExtraUtilizador.PodeApagarFaltaComVencimentoColumn.QualifiedName & " "
            strsql &= "FROM " & DALPESSOAL.Tables.PermissoesExtraUtilizador & " "
            strsql &= "WHERE (" & DALPESSOAL.PermissoesExtraUtilizador.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.PermissoesExtraUtilizador.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & _
                     DALPESSOAL.PermissoesExtraUtilizador.Fk_UtilizadorColumn.QualifiedName & " = @FKUtilizador) "
            ' GROUP BY on the single selected column collapses all live rows for the pair into
            ' their distinct flag values, so duplicates with the same value give one row.
            strsql &= "GROUP BY " & DALPESSOAL.PermissoesExtraUtilizador.PodeApagarFaltaComVencimentoColumn.QualifiedName & " "

            ' The first parameter is passed on its own and the second inside an array, matching
            ' the call shape this SQL.Q overload takes.
            Dim dtPermissoes As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strsql, _
                                                        SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), _
                                                        New SqlParameter() {SQL.Parameter(Of Integer)("FKUtilizador", FKUtilizador)})

            If dtPermissoes.Rows.Count = 0 Then Return False

            Return DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeApagarFaltaComVencimento", False)

        End Function

        ''' <summary>
        ''' Returns the live permission row for the pair, or an all-zero/all-False DTO when none
        ''' exists. A key of 0 therefore means there is no row, which
        ''' SaveUtilizadorComPermissaoExtra relies on to skip the soft delete.
        ''' </summary>
        Public Function GetPermissosExtraUtilizador(FKPessoal As Integer, FKUtilizador As Integer) As DTOPermissoesExtraUtilizador
            Dim dto As New DTOPermissoesExtraUtilizador(0, 0, 0, False, False, False, False, False, False, False, False, False, False, False)
            Dim strsql As String = ""
            strsql = "SELECT * "
            strsql &= "FROM " & DALPESSOAL.Tables.PermissoesExtraUtilizador & " "
            strsql &= "WHERE (" & DALPESSOAL.PermissoesExtraUtilizador.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.PermissoesExtraUtilizador.Fk_PessoalColumn.QualifiedName & " = @FKPessoal) AND (" & _
                     DALPESSOAL.PermissoesExtraUtilizador.Fk_UtilizadorColumn.QualifiedName & " = @FKUtilizador) "

            Dim dtPermissoes As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strsql, _
                                                        SQL.Parameter(Of Integer)("FKPessoal", FKPessoal), _
                                                        New SqlParameter() {SQL.Parameter(Of Integer)("FKUtilizador", FKUtilizador)})

            ' With no row, callers get the default DTO unchanged, so every permission reads as
            ' False.
            If dtPermissoes.Rows.Count = 0 Then Return dto

            ' Only the first live row is read if several exist for the pair.
            dto._PKPermissaoExtraUtilizador = DataRows.Try(dtPermissoes.Rows(0), "PK_PermissoesExtraUtilizador", 0)
            dto._FKPessoal = DataRows.Try(dtPermissoes.Rows(0), "Fk_Pessoal", 0)
            dto._FKUtilizador = DataRows.Try(dtPermissoes.Rows(0), "Fk_Utilizador", 0)
            dto._PodeApagarVencimentos = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeApagarFaltaComVencimento", False)
            dto._PodeValidarPedidoFaltas = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeValidarPedidoFaltas", False)
            dto._PodeValidarPedidoFerias = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeValidarPedidoFerias", False)
            dto._PodeValidarJustifFaltas = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeValidarJustifFaltas", False)
            dto._PodeValidarPedidoAtualizDados = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeValidarPedidoAtualizDados", False)
            dto._PodeValidarPedidoTransfProc = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeValidarPedidoTransfProc", False)
            dto._PodeAutorizarFaltas = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeAutorizarFaltas", False)
            dto._PodeDespacharFaltas = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), "PodeDespacharFaltas", False)
            ' The last three flags are read through column constants whose names differ from the
            ' DTO fields: VeListaCompletaFuncionarios goes to _IgnoraGestaoProcessos,
            ' PodeVerAvaliacaoDesempenho to _AcessoAvaliacaoDesempenho, and
            ' PodeVerFaltasProgramaExterno to _PodeVerBotaoFNaListaPessoal. The save method
            ' applies the same mapping in reverse.
            dto._IgnoraGestaoProcessos = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), DALPESSOAL.PermissoesExtraUtilizador.Columns.VeListaCompletaFuncionarios, False)
            dto._AcessoAvaliacaoDesempenho = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), DALPESSOAL.PermissoesExtraUtilizador.Columns.PodeVerAvaliacaoDesempenho, False)
            dto._PodeVerBotaoFNaListaPessoal = DataRows.Try(Of Boolean)(dtPermissoes.Rows(0), DALPESSOAL.PermissoesExtraUtilizador.Columns.PodeVerFaltasProgramaExterno, False)
            Return dto
        End Function

        ''' <summary>
        ''' Replaces the pair's permissions in two steps: it soft-deletes the row the DTO was loaded
        ''' from, then inserts a new row only if at least one flag is True. Saving all-False
        ''' therefore leaves no live row, which the read methods return as all False.
        ''' </summary>
        Public Sub SaveUtilizadorComPermissaoExtra(FKPessoal As Integer, FKUtilizador As Integer, Dto As DTOPermissoesExtraUtilizador, UtilizadorLog As String)
            '
            '***** APAGO AS PERMISSOES ANTERIORES
            '
            If Dto._PKPermissaoExtraUtilizador <> 0 Then
                ' The old row is stamped with DeletedOn/DeletedBy rather than removed, which is
                ' why both read queries filter on DeletedOn IS NULL.
                Dim x As New DALPESSOAL.PermissoesExtraUtilizador(Dto._PKPermissaoExtraUtilizador)
                x.DeletedOn = Date.Now
                x.DeletedBy = UtilizadorLog
                x.Save(UtilizadorLog)
            End If
            '
            '***** NÃO CRIO NOVAS PERMISSÕES SE NENHUMA FOR DEFINIDA
            '
            If Dto._PodeApagarVencimentos = False AndAlso Dto._PodeValidarPedidoFaltas = False AndAlso Dto._PodeValidarPedidoFerias = False AndAlso Dto._PodeValidarJustifFaltas = False AndAlso Dto._PodeValidarPedidoAtualizDados = False _
                AndAlso Dto._PodeValidarPedidoTransfProc = False AndAlso Dto._PodeAutorizarFaltas = False AndAlso Dto._PodeDespacharFaltas = False AndAlso Dto._IgnoraGestaoProcessos = False AndAlso Dto._AcessoAvaliacaoDesempenho = False AndAlso Dto._PodeVerBotaoFNaListaPessoal = False _
                Then Exit Sub
            '
            '***** GRAVO AS NOVAS
            '
            Dim n As New DALPESSOAL.PermissoesExtraUtilizador(0)
            ' The record built from key 0 above is filled here and written by Save as a separate
            ' row, leaving the soft-deleted row as history.
            n.Fk_Pessoal = FKPessoal
            n.Fk_Utilizador = FKUtilizador
            n.PodeApagarFaltaComVencimento = Dto._PodeApagarVencimentos
            n.PodeValidarPedidoFaltas = Dto._PodeValidarPedidoFaltas
            n.PodeValidarPedidoFerias = Dto._PodeValidarPedidoFerias
            n.PodeValidarJustifFaltas = Dto._PodeValidarJustifFaltas
            n.PodeValidarPedidoAtualizDados = Dto._PodeValidarPedidoAtualizDados
            n.PodeValidarPedidoTransfProc = Dto._PodeValidarPedidoTransfProc
            n.PodeAutorizarFaltas = Dto._PodeAutorizarFaltas
            n.PodeDespacharFaltas = Dto._PodeDespacharFaltas
            n.VeListaCompletaFuncionarios = Dto._IgnoraGestaoProcessos
            n.PodeVerAvaliacaoDesempenho = Dto._AcessoAvaliacaoDesempenho
            n.PodeVerFaltasProgramaExterno = Dto._PodeVerBotaoFNaListaPessoal
            ' The log user is passed to Save, as it is for the soft delete.
            n.Save(UtilizadorLog)
        End Sub

        ''' <summary>
        ''' Item1 has one entry per active, non-deleted staff member with any matched teacher link.
        ''' Item2 has every teacher-user link from the Ident database whose user key is above zero.
        ''' </summary>
        Public Function GetLigacaoGalmelioPessoalGalmelioAlunos_Docentes() As Tuple(Of List(Of DTOLigacaoUtilizadoresPessoalAlunos), List(Of DTOLigacaoUtilizadoresPessoalAlunos))
            Dim lista As New List(Of DTOLigacaoUtilizadoresPessoalAlunos)
            Dim listaUtilizadoresPessoal As New List(Of DTOLigacaoUtilizadoresPessoalAlunos)

            Dim strsql As String = ""
            strsql = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", "
            strsql &= DALPESSOAL.Pessoal.CfColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Fk_TabelaUtilizadoresColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
            strsql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
            ' Unlike the deleted-staff query, this compares Deleted = 0 directly, so rows with a
            ' null Deleted are not returned.
            strsql &= "WHERE (" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) AND (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) "
            strsql &= "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "
            Dim dtTodos As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strsql, SQL.EmptyParam)


            strsql = "SELECT " & DALIDENT.LigacaoUtilizadorProfessor.Fk_UtilizadorColumn.QualifiedName & ", " & DALIDENT.Professor.NomeColumn.QualifiedName & ", " & DALIDENT.Professor.Pk_ProfessorColumn.QualifiedName & ", " & DALIDENT.Professor.NumeroContribuinteColumn.QualifiedName & " "
            strsql &= "FROM " & DALIDENT.Tables.LigacaoUtilizadorProfessor & " INNER JOIN "
            strsql &= DALIDENT.Tables.Professor & " ON " & DALIDENT.LigacaoUtilizadorProfessor.Fk_ProfessorColumn.QualifiedName & " = " & DALIDENT.Professor.Pk_ProfessorColumn.QualifiedName & " "
            ' Only links with a positive user key are kept, so every Item2 entry has
            ' _FKUtilizadorProfessor > 0.
            strsql &= "WHERE (" & DALIDENT.LigacaoUtilizadorProfessor.Fk_UtilizadorColumn.QualifiedName & " > 0) "
            strsql &= "ORDER BY " & DALIDENT.Professor.NomeColumn.QualifiedName & " "

            Dim dtDocentes As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Ident, strsql, SQL.EmptyParam)

            '
            '***** RECOLHE OS DOCENTES DE ALUNOS E DOCENTES GALMELIO PESSOAL
            '
            For Each r1 As DataRow In dtDocentes.Rows
                ' Item2 entries carry only teacher-side data; the staff-side fields are zero or
                ' blank, Docente is True and the error flag is False.
                listaUtilizadoresPessoal.Add(New DTOLigacaoUtilizadoresPessoalAlunos(0, 0, "", True, "", 0, _
                        DataRows.Try(r1, "Pk_Professor", 0), _
                        DataRows.Try(Of String)(r1, "Nome", ""), _
                        DataRows.Try(Of String)(r1, "NumeroContribuinte", ""), _
                        DataRows.Try(r1, "Fk_Utilizador", 0), False))
            Next


            '
            '***** RECOLHE OS DOCENTES DA ESTRUTURA DE DOCENTES
            '
            For Each r As DataRow In dtTodos.Rows
                ' The staff row's user key is tried first against the teacher links; the tax
                ' number (CF) is used only if that finds nothing.
                Dim cfUtilizador As Integer = DataRows.Try(r, "Fk_TabelaUtilizadores", 0)
                Dim cf As String = DataRows.Try(Of String)(r, "CF", "0")


                Dim FKProfessorAlunos As Integer = 0
                Dim NomeProfessorAlunos As String = ""
                Dim ContribuinteProfessorAlunos As String = ""
                Dim fkUtilizadorProf As Integer = 0
                Dim dtoLigacao As DTOLigacaoUtilizadoresPessoalAlunos = Nothing
                If cfUtilizador > 0 Then
                    dtoLigacao = listaUtilizadoresPessoal.FirstOrDefault(Function(w) w._FKUtilizadorProfessor = cfUtilizador)
                End If
                ' The tax-number fallback runs only when CF is longer than one character, so the
                ' default "0" and blank or one-character values never match.
                If dtoLigacao Is Nothing AndAlso cf.Length > 1 Then
                    dtoLigacao = listaUtilizadoresPessoal.FirstOrDefault(Function(w) w._NIFProfessor = cf AndAlso w._FKUtilizadorProfessor > 0)
                End If
                If Not dtoLigacao Is Nothing Then
                    FKProfessorAlunos = dtoLigacao._PKProfessor
                    NomeProfessorAlunos = dtoLigacao._NomeProfessor
                    ContribuinteProfessorAlunos = dtoLigacao._NIFProfessor
                    fkUtilizadorProf = dtoLigacao._FKUtilizadorProfessor
                End If

                ' erro is True when the staff user key equals the matched teacher's user key.
                ' Worked cases: key 57 matched by key gives 57 = 57, so True; no user and no match
                ' gives 0 = 0, so True; key 57 matched by CF to user 80 gives False.
                Dim erro As Boolean = (cfUtilizador = fkUtilizadorProf)
                ' Docente counts as True only when the trimmed column value is exactly "S".
                Dim d As Boolean = If(Trim(DataRows.Try(Of String)(r, "Docente", "")) = "S", True, False)

                lista.Add(New DTOLigacaoUtilizadoresPessoalAlunos(DataRows.Try(r, "PK_Pessoal", 0), DataRows.Try(r, "NumProc", 0), DataRows.Try(Of String)(r, "Nome", ""), d, cf, cfUtilizador, FKProfessorAlunos, NomeProfessorAlunos, ContribuinteProfessorAlunos, fkUtilizadorProf, erro))
            Next

            Return Tuple.Create(lista, listaUtilizadoresPessoal)
        End Function

        ''' <summary>
        ''' Applies each link through PessoalService and returns the entries whose association call
        ''' returned False. An empty result means every link was applied.
        ''' </summary>
        Public Function AssociarUtilizadorAoDocenteFuncionario(L As List(Of DTOLigacaoUtilizadoresPessoalAlunos), LogUtilizadorIP As String) As List(Of DTOLigacaoUtilizadoresPessoalAlunos)
            Dim svc As New PessoalService
            Dim tabService As New TabelasGeraisService
            Dim listaProblemas As New List(Of DTOLigacaoUtilizadoresPessoalAlunos)
            For Each dto As DTOLigacaoUtilizadoresPessoalAlunos In L
                ' The teacher's user key is associated with the staff key and Docente flag; the
                ' True argument is passed unchanged for every entry.
                If Not (svc.AssociarUtilizadorAoDocenteFuncionario(dto._FKUtilizadorProfessor, dto._PKPessoal, dto._Docente, True, LogUtilizadorIP)) Then
                    listaProblemas.Add(dto)
                Else
                    ' A log entry is written only when the staff member already had a user
                    ' (non-zero key), so a first assignment is applied without a log line.
                    If dto._FKUtilizadorPessoal <> 0 Then
                        tabService.SaveRegistoLOG(Date.Now.Year, "ALTEROU UTILIZADOR DO PESSOAL", "Alterou Utilizador FK:" & dto._FKUtilizadorPessoal & " do Docente PK:" & dto._PKPessoal & " para o Utilizador FK:" & dto._FKUtilizadorProfessor & "", Nothing, LogUtilizadorIP)
                    End If
                End If
            Next

            Return listaProblemas
        End Function


    End Class

End Namespace
