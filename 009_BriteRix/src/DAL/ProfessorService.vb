Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT

Imports System.Web
Imports System.Web.Security


Imports MilaLia.Core
Imports MilaLia.Core.Ext
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Imports SubSonic


Namespace DAL
Partial Public Class ProfessorService


    ''' <summary>
    ''' Shared helper used by the list and report methods to build a shortened display name when a
    ''' professor's NomeReduzido is blank.
    ''' </summary>
    Dim ServicoUtil As New UtilService
    Dim ServicoCurso As New CursoService

#Region "Professor"

    ''' <summary>
    ''' Loads the professor by key and returns the NumeroContribuinte value from that record.
    ''' </summary>
    Public Function DaNIFDoProfessor(idProfessor As Integer) As String

        Dim Prof As New Professor(idProfessor)

        Return Prof.NumeroContribuinte
    End Function

#Region "Listas"
    ''' <summary>
    ''' Returns the professors of one school that are not soft-deleted. Deleted professors are the
    ''' ones ApagaProfessor flags, so they drop out of this list and every list built on it.
    ''' </summary>
    Public Function DaListaProfessores(IDEscola As Integer) As List(Of DTOProfessores)

        Dim lstProfessores As New List(Of DTOProfessores)
        Dim lst As ProfessorCollection
        Dim objProfessorSQL As Professor

        lst = New ProfessorCollection() _
           .Where(Professor.Columns.Apagado, 0) _
           .Where(Professor.Columns.Fk_Escola, IDEscola) _
            .Load()

        For Each objProfessorSQL In lst

            ' IIf evaluates both of its arguments, so DaPrimeiroUltimoNome runs for every
            ' professor even when NomeReduzido is filled. Its result is used only when
            ' NomeReduzido trims to "". The two "" arguments leave the DTO's login and password
            ' fields empty.
            lstProfessores.Add(New DTOProfessores(objProfessorSQL.Nome,
                                                              IIf(Trim(objProfessorSQL.NomeReduzido) = "", ServicoUtil.DaPrimeiroUltimoNome(objProfessorSQL.Nome), objProfessorSQL.NomeReduzido),
                                                              objProfessorSQL.NumeroContribuinte, objProfessorSQL.Email,
                                                             IDEscola,
                                                              objProfessorSQL.Pk_Professor,
                                                              objProfessorSQL.Telefone,
                                                              objProfessorSQL.NumID, "", "", objProfessorSQL.ProfessorExternoEscola))

        Next

        Return lstProfessores

    End Function

    ''' <summary>
    ''' Wraps DaListaProfessores in a one-table DataSet for binding. The columns follow the DTO's
    ''' constructor order, and Login and Senha are always written as "".
    ''' </summary>
    Public Function DaListaProfessoresDataSet(IDEscola As Integer, Optional ColocaProfessorVazio As Boolean = False) As DataSet

        Dim dt As New DataTable
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("NomeReduzido", GetType(String))
        dt.Columns.Add("NumeroContribuinte", GetType(String))
        dt.Columns.Add("Email", GetType(String))
        dt.Columns.Add("FK_Escola", GetType(Integer))
        dt.Columns.Add("PK_Professor", GetType(Integer))
        dt.Columns.Add("Telefone", GetType(String))
        dt.Columns.Add("NumeroIdentificacao", GetType(String))
        dt.Columns.Add("Login", GetType(String))
        dt.Columns.Add("Senha", GetType(String))
        dt.Columns.Add("ProfessorExterno", GetType(Boolean))
        dt.AcceptChanges()

        ' An optional placeholder row ("--", PK_Professor 0, FK_Escola 1) lets a bound list offer
        ' "no professor". It is sorted by Nome together with the real rows rather than pinned to a
        ' fixed position.
        If ColocaProfessorVazio Then
            dt.Rows.Add("--", "--", "", "", 1, 0, "", "", "", "", False)

        End If

        Dim listProfessoresSQL As List(Of DTOProfessores) = DaListaProfessores(IDEscola)

        For Each objProfessorSQL As DTOProfessores In listProfessoresSQL
            dt.Rows.Add(objProfessorSQL.Nome, objProfessorSQL.NomeReduzido, objProfessorSQL.NumeroContribuinte, objProfessorSQL.Email, objProfessorSQL.FK_Escola, objProfessorSQL.PK_Professor, objProfessorSQL.Telefone, objProfessorSQL.NumeroIdentificacao, "", "", objProfessorSQL.Professor_Externo)
        Next

        Dim ds As New DataSet
        ' The table handed back is the sorted copy produced from dt, not dt itself.
        ds.Tables.Add(dt.Sort("Nome").ToTable)

        Return ds

    End Function

#End Region

    ''' <summary>
    ''' Soft delete: sets Apagado and saves with the caller's IP, so the row stays in the database.
    ''' It then drops out of DaListaProfessores, and only VerificaProfessorApagado selects it. The
    ''' method returns True whenever Save does not throw.
    ''' </summary>
    Function ApagaProfessor(IDProfessor As Integer, LogUtilizadorIP As String) As Boolean

        Dim objProfessorSQL As New Professor(IDProfessor)
        objProfessorSQL.Apagado = True

        objProfessorSQL.Save(LogUtilizadorIP)

        Return True

    End Function

    ''' <summary>
    ''' Changes an existing professor's name and recomputes NomeReduzido with DaNomeReduzido. The
    ''' DaListaProfessores fallback uses DaPrimeiroUltimoNome instead. Keys that load no record
    ''' (IsNew) are ignored, so this never inserts a new professor.
    ''' </summary>
    Sub UpadateNomeProfessor(IDProfessor As Integer, Nome As String)

        Dim serv As New UtilService
        Dim objProfessorSQL As New Professor(IDProfessor)

        If Not objProfessorSQL.IsNew Then
            objProfessorSQL.Nome = Nome
            objProfessorSQL.NomeReduzido = serv.DaNomeReduzido(Nome)
            objProfessorSQL.Save()
        End If
    End Sub

    ''' <summary>
    ''' Saves each DTO through DocenteService and, for newly created professors, may open a
    ''' membership account. The result maps each created account's ProviderUserKey to the
    ''' professor's Nome, and it holds only accounts that were also linked to a professor.
    ''' </summary>
    Function GravaProfessor(Lista As List(Of DTOProfessores), LoginPretendido As String, PasswPretendida As String, LoginBI As Boolean, PasswBI As Boolean, user As String, ip As String) As Dictionary(Of Integer, String)

        Dim Result As New Dictionary(Of Integer, String)
        Dim Servico As New DocenteService
        Dim NovoProfessor As Boolean
        Dim Login, Passw As String
        Dim existeUtilizador As MembershipUser
        Dim novoUtilizador As MembershipUser

        For Each Professor As DTOProfessores In Lista

            ' Whether the professor is new must be decided before GravaDocente runs, because that
            ' call overwrites PK_Professor on the caller's DTO with the saved key.
            NovoProfessor = False
            If Professor.PK_Professor = 0 Then
                NovoProfessor = True
            Else
                NovoProfessor = False
            End If

            ' The IP passed to GravaDocente is prefixed with "@Prof:".
            ' CriaLigacaoEntreUtilizadorEProfessor further down receives the bare ip.
            Professor.PK_Professor = Servico.GravaDocente(Professor, user, "@Prof:" & ip)

            'Criação do utilizador para quem tiver 
            'a listagem do professor
            Login = Professor.NumeroContribuinte
            ' Login resolution order: NIF by default, NumID when LoginBI is set, and
            ' LoginPretendido when it is not blank. For example, with LoginBI True and
            ' LoginPretendido "", the login is NumID.
            If LoginBI Then
                Login = Professor.NumID
            End If
            Passw = Professor.NumeroContribuinte
            If PasswBI Then
                Passw = Professor.NumeroContribuinte
                'NIF, que é a informação que vem no sql
            End If
            If Trim(LoginPretendido) <> "" Then
                Login = LoginPretendido
            End If
            ' A non-blank PasswPretendida overrides the NIF-based password. LoginPretendido and
            ' PasswPretendida apply to every DTO in the list. With two new professors and
            ' LoginPretendido "x", only the first gets an account, because GetUser finds "x" for
            ' the second.
            If Trim(PasswPretendida) <> "" Then
                Passw = PasswPretendida
            End If

            'A institução opta Pelo número de bilhete de indenitide com password o nif:
            If NovoProfessor AndAlso Trim(Login) <> "" Then

                existeUtilizador = GalmelioMembership.GetUser(Login)
                ' An account is created only when no membership user has this login. The password
                ' is encrypted with Keys.MembershipPasswordHash before it reaches CreateUser.
                If existeUtilizador Is Nothing Then

                    novoUtilizador = GalmelioMembership.CreateUser(Login, Passw.Encrypt(Keys.MembershipPasswordHash), Professor.Email)

                    ' The role, the link and the Result entry are added only when the docente has
                    ' no linked user yet. Otherwise the account just created is not linked and not
                    ' reported.
                    If Not Servico.VerificaSeDocenteTemUtilizador(Professor.PK_Professor) Then
                        Roles.AddUserToRole(Login, "Pessoal Docente")
                        Servico.CriaLigacaoEntreUtilizadorEProfessor(novoUtilizador.ProviderUserKey, Professor.PK_Professor, user, ip)
                        Result(novoUtilizador.ProviderUserKey) = Professor.Nome
                    End If
                End If
            End If

        Next

        Return Result

    End Function

#End Region

#Region "ProfessorTurno"

    ''' <summary>
    ''' Removes every ProfessorCargaHorarium row tied to this record's Fk_OfertaTurno, then the
    ''' ProfessorTurno row itself. The record is loaded first because its Fk_OfertaTurno is needed
    ''' before the delete. The method returns True whenever neither delete throws.
    ''' </summary>
    Function ApagaProfessorTurno(IDProfessorTurno As Integer) As Boolean

        Dim objProfessorTurnoSQL As New ProfessorTurno(IDProfessorTurno)

        SubSonic.ActiveRecord(Of ProfessorCargaHorarium).Delete(ProfessorCargaHorarium.Columns.Fk_OfertaTurno, objProfessorTurnoSQL.Fk_OfertaTurno)
        SubSonic.ActiveRecord(Of ProfessorTurno).Delete(IDProfessorTurno)

        Return True

    End Function

    ''' <summary>
    ''' Upserts each DTO by PK_ProfessorTurno: the record is loaded by that key, its fields are
    ''' overwritten, and then it is saved. The method returns True once the whole list is saved.
    ''' </summary>
    Function GravaProfessorTurno(Lista As List(Of DTOProfessoresDaDisciplina)) As Boolean

        Dim objProfessorTurnoSQL As ProfessorTurno

        For Each dto As DTOProfessoresDaDisciplina In Lista

            objProfessorTurnoSQL = New ProfessorTurno(dto.PK_ProfessorTurno)

            objProfessorTurnoSQL.Fk_OfertaTurno = dto.FK_OfertaTurno
            objProfessorTurnoSQL.Fk_Professor = dto.FK_Professor
            objProfessorTurnoSQL.Inicio = dto.Inicio
            objProfessorTurnoSQL.Fim = dto.Fim
            objProfessorTurnoSQL.Activo = dto.Activo
            ' A substitute of Nothing or 0 both clear Fk_ProfessorSubstitui through its HasValue
            ' flag. Only a non-zero id is stored, so FK_ProfessorSubstitui = 0 means "no
            ' substitute".
            If Not dto.FK_ProfessorSubstitui.HasValue Then
                objProfessorTurnoSQL.Fk_ProfessorSubstituiHasValue = False
            Else
                If dto.FK_ProfessorSubstitui.Value = 0 Then
                    objProfessorTurnoSQL.Fk_ProfessorSubstituiHasValue = False
                Else
                    objProfessorTurnoSQL.Fk_ProfessorSubstitui = dto.FK_ProfessorSubstitui.Value
                End If
            End If

            objProfessorTurnoSQL.Save()

        Next

        Return True

    End Function

    ''' <summary>
    ''' Saves the rows of a grid table shaped like DaListaProfessoresTurmaDisciplinaDataTable's
    ''' output, which supplies the Turno column. The turn number in each row is first resolved to
    ''' its FK_OfertaTurno within the given offer, then every row is saved through
    ''' GravaProfessorTurno.
    ''' </summary>
    Function GravaProfessorTurnoDataSet(DSProfessorTurno As DataSet, IDOfertaCurricular As Integer) As Boolean
        Dim servico As New MatriculaService

        For Each drTur As DataRow In DSProfessorTurno.Tables(0).Rows
            ' Rows in Deleted state are skipped because reading their current values throws. They
            ' are therefore neither resolved nor saved here.
            If Not drTur.RowState = DataRowState.Deleted Then
                drTur("FK_OfertaTurno") = servico.DaIdOfertaTurno(IDOfertaCurricular, drTur("Turno"))
                ' AcceptChanges turns the modified row back to Unchanged. Deleted rows were
                ' skipped, so the second loop sees the same Deleted rows as the first.
                drTur.AcceptChanges()
            End If
        Next

        Dim ListPercentuais As New List(Of DTOProfessoresDaDisciplina)

        For Each drProfTurma As DataRow In DSProfessorTurno.Tables(0).Rows
            If Not drProfTurma.RowState = DataRowState.Deleted Then
                Dim Inicio As DateTime = UtilService.CDateMinha(drProfTurma(ProfessorTurno.Columns.Inicio))
                Dim Fim As DateTime = UtilService.CDateMinha(drProfTurma(ProfessorTurno.Columns.Fim))

                Dim fk_profSub As Integer? = Nothing
                ' A DBNull substitute becomes Nothing, and GravaProfessorTurno then clears the
                ' column.
                If Not drProfTurma(ProfessorTurno.Columns.Fk_ProfessorSubstitui) Is DBNull.Value Then
                    fk_profSub = CInt(drProfTurma(ProfessorTurno.Columns.Fk_ProfessorSubstitui))
                End If

                ' Turno is passed as 0 and both names as "", because GravaProfessorTurno reads
                ' none of them.
                ListPercentuais.Add(New DTOProfessoresDaDisciplina(drProfTurma(ProfessorTurno.Columns.Pk_ProfessorTurno), drProfTurma(ProfessorTurno.Columns.Fk_OfertaTurno), 0, drProfTurma(ProfessorTurno.Columns.Fk_Professor), "", "", Inicio, Fim, CBool(drProfTurma(ProfessorTurno.Columns.Activo)), fk_profSub))

            End If
        Next

        Return GravaProfessorTurno(ListPercentuais)

    End Function

    ''' <summary>
    ''' Lists the professor assignments of every turn in one curricular offer. The join to
    ''' OfertaTurno filters by offer and adds the turn Numero, and all the professors' names are
    ''' then fetched in one further query.
    ''' </summary>
    Function DaListaProfessoresTurmaDisciplina(IDOfertaCurricular As Integer) As List(Of DTOProfessoresDaDisciplina)

        Dim Result As New List(Of DTOProfessoresDaDisciplina)
        Dim ds As New DataSet
        Dim idsProfessores As List(Of Integer)
        Dim lstProfessor As List(Of Professor)
        Dim nomeCompleto = ""
        Dim nomeReduzido = ""


        ds = DB.Select(ProfessorTurno.Columns.Pk_ProfessorTurno, _
                       ProfessorTurno.Columns.Fk_OfertaTurno, _
                       ProfessorTurno.Columns.Fk_Professor, _
                       ProfessorTurno.Columns.Inicio, _
                       ProfessorTurno.Columns.Fim, _
                       ProfessorTurno.Columns.Activo, _
                       ProfessorTurno.Columns.Fk_ProfessorSubstitui, _
                       OfertaTurno.Columns.Numero) _
               .From(ProfessorTurno.Schema) _
                   .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                   .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
               .ExecuteDataSet

        ' The distinct professor ids feed an IN clause, so names are loaded once rather than once
        ' per row.
        idsProfessores = ds.Tables(0).Distinct(ProfessorTurno.Columns.Fk_Professor).ToList

        ' When no assignments exist, the list {0} keeps the IN clause from being empty. Only a
        ' professor stored with key 0 would then match.
        lstProfessor = New ProfessorCollection() _
            .Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(idsProfessores.Count = 0, New List(Of Integer) From {0}, idsProfessores)) _
            .Load() _
            .GetList

        For Each drTur As DataRow In ds.Tables(0).Rows

            Dim idProf As Integer = drTur.Try(ProfessorTurno.Columns.Fk_Professor, 0)
            Dim prof As Professor = lstProfessor.Find(Function(l) l.Pk_Professor = idProf)

            nomeCompleto = ""
            nomeReduzido = ""

            If Not prof Is Nothing Then
                nomeCompleto = prof.Nome
                nomeReduzido = prof.NomeReduzido
                ' NomeReduzido falls back to DaNomeReduzido when it is blank. If no professor is
                ' found, both names stay "".
                If Trim(nomeReduzido) = "" Then
                    nomeReduzido = ServicoUtil.DaNomeReduzido(prof.Nome)
                End If
            End If

            ' Each column is read through Try with a fallback: 0 for keys and Numero, 1900-01-01
            ' for dates, and False for Activo. Dates keep only their date part, and a null
            ' substitute arrives as 0, which GravaProfessorTurno treats as "none".
            Result.Add(New DTOProfessoresDaDisciplina(drTur.Try("Pk_ProfessorTurno", 0),
                                                      drTur.Try("Fk_OfertaTurno", 0),
                                                      drTur.Try("Numero", 0),
                                                      drTur.Try("FK_Professor", 0),
                                                      nomeCompleto,
                                                      nomeReduzido,
                                                      drTur.Try("Inicio", New Date(1900, 1, 1)).Date,
                                                      drTur.Try("Fim", New Date(1900, 1, 1)).Date,
                                                      drTur.Try("Activo", False),
                                                      drTur.Try("Fk_ProfessorSubstitui", 0)))

        Next

        Return Result

    End Function

    ''' <summary>
    ''' Returns the same data as DaListaProfessoresTurmaDisciplina as an editable table. Its Turno
    ''' column holds the turn Numero and is read back by GravaProfessorTurnoDataSet.
    ''' </summary>
    Function DaListaProfessoresTurmaDisciplinaDataTable(IDOfertaCurricular As Integer) As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("PK_ProfessorTurno", GetType(Integer))
        dt.Columns.Add("FK_OfertaTurno", GetType(Integer))
        dt.Columns.Add("Turno", GetType(Integer))
        dt.Columns.Add("FK_Professor", GetType(Integer))
        dt.Columns.Add("Inicio", GetType(Date))
        dt.Columns.Add("Fim", GetType(Date))
        dt.Columns.Add("Activo", GetType(Boolean))
        dt.Columns.Add("FK_ProfessorSubstitui", GetType(Integer))
        dt.AcceptChanges()

        Dim lst As List(Of DTOProfessoresDaDisciplina) = DaListaProfessoresTurmaDisciplina(IDOfertaCurricular)

        For Each p In lst
            dt.Rows.Add(p.PK_ProfessorTurno, p.FK_OfertaTurno, p.Turno, p.FK_Professor, p.Inicio, p.Fim, p.Activo, p.FK_ProfessorSubstitui)
            ' AcceptChanges leaves every loaded row Unchanged. Removing such a row from the grid
            ' then marks it Deleted instead of dropping it, and GravaProfessorTurnoDataSet skips
            ' rows in that state.
            dt.AcceptChanges()
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Lists the professors assigned to any turn of any curricular offer of one class. The GroupBy
    ''' on Fk_Professor gives one row per professor even when that professor teaches several offers.
    ''' </summary>
    Function DaListaProfessoresTurma(IDTurma As Integer) As DataTable

        'Cria datatable de resultado
        Dim dtResult As New DataTable
        dtResult.Columns.Add("IDProfessor", GetType(Integer))
        dtResult.Columns.Add("Professor", GetType(String))
        dtResult.Columns.Add("ProfessorReduzido", GetType(String))
        dtResult.Columns.Add("Fk_Turma", GetType(Integer))
        dtResult.AcceptChanges()

        Dim ds As New DataSet
        Dim idsProfessores As List(Of Integer)
        Dim lstProfessor As List(Of Professor)
        Dim nomeCompleto = ""
        Dim nomeReduzido = ""
        Dim pk As Integer

        ds = DB.Select(New Aggregate(ProfessorTurno.Fk_ProfessorColumn, "IDProfessor", AggregateFunction.GroupBy)) _
            .From(ProfessorTurno.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
            .ExecuteDataSet

        idsProfessores = ds.Tables(0).Distinct("IDProfessor").ToList

        ' An empty id list is replaced by {0} so the IN clause still has a value.
        lstProfessor = New ProfessorCollection() _
            .Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(idsProfessores.Count = 0, New List(Of Integer) From {0}, idsProfessores)) _
            .Load() _
            .GetList

        For Each drProf As DataRow In ds.Tables(0).Rows

            pk = drProf.Try("IDProfessor", 0)
            Dim prof As Professor = lstProfessor.Find(Function(l) l.Pk_Professor = pk)

            nomeCompleto = ""
            nomeReduzido = ""

            If Not prof Is Nothing Then
                nomeCompleto = prof.Nome
                nomeReduzido = prof.NomeReduzido
            End If

            ' The shortened name comes from DaNomeReduzido on the full name when NomeReduzido is
            ' blank. A professor id with no loaded record gets "" for both names.
            dtResult.Rows.Add(pk, nomeCompleto, IIf(Trim(nomeReduzido) = "", ServicoUtil.DaNomeReduzido(nomeCompleto), nomeReduzido), IDTurma)
        Next

        Return dtResult

    End Function

#End Region


#Region "Relatórios"

    ''' <summary>
    ''' Returns the professor's name fields only when that professor is flagged Apagado. A professor
    ''' who is not deleted, or an unknown id, yields a DataSet whose table has no rows.
    ''' </summary>
    Function VerificaProfessorApagado(Professor As Integer) As DataSet

        Dim ds As New DataSet
        ds = DB.Select(BriteRix.DALIDENT.Professor.Columns.Nome, BriteRix.DALIDENT.Professor.Columns.NomeReduzido, BriteRix.DALIDENT.Professor.Columns.NumeroContribuinte,
                        BriteRix.DALIDENT.Professor.Columns.Fk_Escola, BriteRix.DALIDENT.Professor.Columns.Pk_Professor) _
                .From(BriteRix.DALIDENT.Professor.Schema) _
                .Where(BriteRix.DALIDENT.Professor.Columns.Pk_Professor).IsEqualTo(Professor) _
                .And(BriteRix.DALIDENT.Professor.Columns.Apagado).IsEqualTo(True) _
                .OrderAsc(BriteRix.DALIDENT.Professor.Columns.Nome) _
                .ExecuteDataSet

        Return ds

    End Function

    ''' <summary>
    ''' Lists the professors who hold at least one turn in a class of the given school year, with
    ''' one row per professor sorted by name. Every professor is loaded and then narrowed in memory
    ''' to the ids found by the grouped join.
    ''' </summary>
    Function DaListaProfessoresAnoLectivo(AnoLectivo As Integer, IDEscola As Integer) As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("IDProfessor", GetType(Integer))
        dt.Columns.Add("Professor", GetType(String))
        dt.Columns.Add("AnoLectivo", GetType(Integer))
        dt.Columns.Add("NomeReduzido", GetType(String))
        dt.AcceptChanges()

        Dim lstProfessorSQL = New ProfessorCollection().Load.GetList
        Dim ds = DB.Select(New Aggregate(ProfessorTurno.Fk_ProfessorColumn, "IDProfessor", AggregateFunction.GroupBy)) _
            .From(ProfessorTurno.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
            .ExecuteDataSet.Tables(0)

        Dim lstUsedProf As List(Of Integer) = ds.Distinct("IDProfessor").ToList
        ' FindAll keeps only professors whose key appears among the ids used in that year. A
        ' professor with no assignment in the year is left out.
        Dim lstProfFiltered As List(Of Professor) = lstProfessorSQL.FindAll(Function(p) lstUsedProf.Contains(p.Pk_Professor))

        For Each p As Professor In lstProfFiltered
            Dim NomeReduzido = p.NomeReduzido
            ' A blank NomeReduzido falls back to the first and last name, as in
            ' DaListaProfessores.
            If Trim(NomeReduzido) = "" Then
                NomeReduzido = ServicoUtil.DaPrimeiroUltimoNome(p.Nome)
            End If
            dt.Rows.Add(p.Pk_Professor, p.Nome, AnoLectivo, NomeReduzido)
        Next

        ' The result is a sorted copy ordered by the Professor column.
        Return dt.Sort("Professor").ToTable

    End Function

#End Region

End Class
End Namespace
