' Builds the list of school users (teachers and non-teaching staff) as objUtilizador records
' wrapped in a responseUtilizadores. The public entry point may first turn a NIF into record keys
' through MapNifsEmPks. When the personnel subsystem is present, one union query over the
' personnel tables supplies both kinds of user. Otherwise GetUtilizadores_SoDocentes gathers
' teacher keys from each enabled teaching subsystem and reads them from the identity tables.
' Postal codes and logins are fetched in batches after the main query and matched to each row in
' memory, and any exception is caught and returned as a failed response carrying its text and
' whatever users were already built.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.GLOBAL_
Imports TalroZo.Helpers
Imports TalroZo.SIGEWeb.BaseResponse

Namespace API.SIGEWeb

    Public Class Utilizadores

        Private sTurmas As Turmas = New Turmas()

#Region "GetUtilizadores_Docente_e_NaoDocente"
        ''' <summary>
        ''' AnoLetivo selects teachers and the academic-year dates, and AnoCivil selects
        ''' non-teaching staff. A non-empty LFKPessoalParaFiltrar restricts the result to those
        ''' keys. dataFiltro, when set, drops rows that have not changed, but it only takes effect
        ''' on the personnel path below.
        ''' </summary>
        Public Function GetUtilizadores_Docente_NaoDocente(ByVal AnoLetivo As Integer, ByVal AnoCivil As Integer, ByVal LFKPessoalParaFiltrar As List(Of Integer), ByVal NifViaSige As String, ByVal TipoUtilizadorViaSIGE As String, ByVal dataFiltro As DateTime?) As responseUtilizadores
            Dim LObjsUtilizadores As New List(Of objUtilizador)
            Dim sucesso As Boolean = False
            Dim mensagemErro As String = ""
            Try
                If (LFKPessoalParaFiltrar.Count = 0 AndAlso NifViaSige <> "") Then
                    ' The NIF is mapped only when no explicit keys were given. If it matches
                    ' nothing, the list stays empty and an empty, successful response is
                    ' returned.
                    Me.MapNifsEmPks(LFKPessoalParaFiltrar, NifViaSige, TipoUtilizadorViaSIGE)
                    If LFKPessoalParaFiltrar.Count = 0 Then
                        Return New responseUtilizadores(True, "", LObjsUtilizadores)
                    End If
                End If

                If (Not SubSistema.TemPessoal) Then
                    ' Both dates default to today, so a missing academic-year row gives a one-day
                    ' range. That range only matters for the EFA query in
                    ' GetUtilizadores_SoDocentes.
                    Dim DiaInicio As Date = Date.Now.Date
                    Dim DiaFim As Date = Date.Now.Date
                    ' The year row is looked up by its Ano column. The start of the first period
                    ' and the end of the third period bound the academic year.
                    Dim AnoLectivoRow As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, AnoLetivo)
                    If (Not AnoLectivoRow.IsNew) Then
                        If AnoLectivoRow.P1DataInicioHasValue Then
                            DiaInicio = AnoLectivoRow.P1DataInicio.Date
                        End If
                        If AnoLectivoRow.P3DataFimHasValue Then
                            DiaFim = AnoLectivoRow.P3DataFim.Date
                        End If
                    End If

                    ' Without the personnel subsystem, the keys in the list are Professor keys
                    ' (MapNifsEmPks fills them from the identity tables in this case). AnoCivil
                    ' and dataFiltro are not passed on, so neither affects this path.
                    Return Me.GetUtilizadores_SoDocentes(AnoLetivo, LFKPessoalParaFiltrar, DiaInicio, DiaFim)
                End If

                ' First half: active, non-deleted teachers ('S') with a service-time row for
                ' AnoLetivo. The INNER JOIN drops anyone without such a row, while the LEFT joins
                ' keep people who have no nationality or identification type. The identification
                ' code is aliased CodTipoIdentificacao so the loop can read it by that name.
                Dim query As String = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Pessoal.MyBrivozaIDColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.ModifiedOnColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Pessoal.SexoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Data_NasColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Pessoal.MoradaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.TelefColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Pessoal.TelemovelInstitucionalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Pessoal.NumeroIdentificacaoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Id_CodPostalColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Pessoal.Data_EmiColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Data_ValColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & ", " & _
                                            DALPESSOAL.Me_Nacionalidade.NacionalidadeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores & ", " & _
                                            DALPESSOAL.Me_TipoIdentificacao.CodColumn.QualifiedName & " CodTipoIdentificacao " & _
                                    "FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN " & _
                                            DALPESSOAL.Tables.PessoalTempoServico & " ON " & _
                                            DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " LEFT OUTER JOIN " & _
                                            DALPESSOAL.Tables.Me_Nacionalidade & " ON " & DALPESSOAL.Pessoal.NacionalidadeColumn.QualifiedName & " = " & DALPESSOAL.Me_Nacionalidade.Pk_NacionalidadeColumn.QualifiedName & " LEFT OUTER JOIN " & _
                                            DALPESSOAL.Tables.Me_TipoIdentificacao & " ON " & DALPESSOAL.Pessoal.Fk_TipoIdentificacaoColumn.QualifiedName & " = " & DALPESSOAL.Me_TipoIdentificacao.Pk_Me_TipoIdentificacaoColumn.QualifiedName & " " & _
                                    "WHERE (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) AND (" & DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName & " = " & AnoLetivo & ") AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') "
                ' The same key filter has to be added to both halves of the union. Otherwise the
                ' unfiltered half would return everyone of its kind.
                If LFKPessoalParaFiltrar.Count > 0 Then
                    query &= "AND (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(LFKPessoalParaFiltrar, "") & ") "
                End If

                ' UNION requires both SELECTs to list the same columns in the same order. It also
                ' removes identical rows, and the two halves cannot overlap because one requires
                ' Docente 'S' and the other 'N'.
                query &= "UNION "

                ' Second half: active, non-deleted non-teaching staff ('N') whose service-time
                ' year equals the AnoCivil parameter rather than the academic year.
                query &= "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.MyBrivozaIDColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.ModifiedOnColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.SexoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Data_NasColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.MoradaColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.TelefColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.TelemovelInstitucionalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.NumeroIdentificacaoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Id_CodPostalColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.Data_EmiColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Data_ValColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Me_Nacionalidade.NacionalidadeColumn.QualifiedName & ", " & _
                                    DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores & ", " & DALPESSOAL.Me_TipoIdentificacao.CodColumn.QualifiedName & " CodTipoIdentificacao " & _
                            "FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN " & DALPESSOAL.Tables.PessoalTempoServico & " ON " & _
                                      DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " LEFT OUTER JOIN " & _
                                      DALPESSOAL.Tables.Me_Nacionalidade & " ON " & DALPESSOAL.Pessoal.NacionalidadeColumn.QualifiedName & " = " & DALPESSOAL.Me_Nacionalidade.Pk_NacionalidadeColumn.QualifiedName & " LEFT OUTER JOIN " & _
                                      DALPESSOAL.Tables.Me_TipoIdentificacao & " ON " & DALPESSOAL.Pessoal.Fk_TipoIdentificacaoColumn.QualifiedName & " = " & DALPESSOAL.Me_TipoIdentificacao.Pk_Me_TipoIdentificacaoColumn.QualifiedName & " " & _
                            "WHERE (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) AND (" & DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName & " = @AnoCivil ) AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'N') "
                If LFKPessoalParaFiltrar.Count > 0 Then
                    query &= "AND (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(LFKPessoalParaFiltrar, "") & ") "
                End If

                Dim RTutores As DataTable = SQL.Q(BdItem.Pessoal, query, SQL.Parameter("AnoCivil", AnoCivil))

                ' The distinct postal-code ids are collected so every code is fetched in one query
                ' instead of one query per person.
                Dim LFkCodPostal As List(Of Integer) = RTutores.Distinct("Id_CodPostal").ToList

                query = "SELECT " & DALMISI.T_Codigos_Postai.IdColumn.QualifiedName & ", " & DALMISI.T_Codigos_Postai.CodigoColumn.QualifiedName & ", " & DALMISI.T_Codigos_Postai.CP3Column.QualifiedName & ", " & DALMISI.T_Codigos_Postai.LocalidadeColumn.QualifiedName & " "
                query &= "FROM " & DALMISI.Tables.T_Codigos_Postai & " "
                query &= "WHERE (" & DALMISI.T_Codigos_Postai.IdColumn.QualifiedName & " IN " & UtilService.BuildIN(LFkCodPostal, "") & ") "
                ' Postal codes live in the Common database, not the personnel one, so they cannot
                ' be joined above. GetCodigoPostal matches them to each row in memory.
                Dim RCodPostais As DataTable = SQL.Q(BdItem.Common, query, SQL.EmptyParam)

                ' Logins are resolved once for all distinct user-table keys in the result, then
                ' looked up per row inside the loop.
                Dim mUserNameManager = UserNameManager.FromUtilizadores(RTutores.Distinct(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).ToList())

                ' Item1 holds the teacher prefix and Item2 the staff prefix. Both are trimmed
                ' because they are concatenated in front of the process number and then converted
                ' to a number.
                Dim RespostaConfiguracoes = (New TalroZo.Pessoal.ConfiguracoesService).GetPrefixoProcessoExportarSige()
                Dim PrefixoNumProcFuncionarios As String = Trim(RespostaConfiguracoes.Item2)
                Dim PrefixoNumProcProfessores As String = Trim(RespostaConfiguracoes.Item1)

                For Each RPessoal As DataRow In RTutores.Rows
                    If dataFiltro.HasValue Then

                        ' A missing or null ModifiedOn becomes Nothing, and CheckIfRegistoAlterado
                        ' decides how such a row compares with dataFiltro.
                        Dim Modifiedon = RPessoal.Try(Of DateTime?)("ModifiedOn", Nothing)

                        If (Not Helpers.CheckIfRegistoAlterado(dataFiltro.Value, Modifiedon)) Then
                            Continue For
                        End If
                    End If

                    ' The tuple comes back as (Codigo, CP3, Localidade). A missing or zero postal
                    ' id yields three empty strings.
                    Dim CodigoPostal = Me.GetCodigoPostal(RPessoal.Try("Id_CodPostal", 0), RCodPostais)

                    Dim tpUtilizador As TipodeUtilizador = TipodeUtilizador.Professor

                    Dim sexo As TipodeSexo = TipodeSexo.Indefinido
                    Select Case Trim(RPessoal.Try(Of String)("Sexo", ""))
                        Case "F" : sexo = TipodeSexo.Feminino
                        Case "M" : sexo = TipodeSexo.Masculino
                    End Select

                    ' Users start as Professor, and any Docente value other than 'S' turns them
                    ' into Funcionario. In practice the union only returns 'S' or 'N'.
                    If (Trim(RPessoal.Try(Of String)("Docente", "")) <> "S") Then
                        tpUtilizador = TipodeUtilizador.Funcionario
                    End If

                    ' A missing CF becomes "0". The value is passed twice to the constructor.
                    Dim CF As String = RPessoal.Try(Of String)("CF", "0")

                    Dim CodTipoIdentificacao As Integer? = Nothing
                    ' A zero or missing code is passed as Nothing rather than 0, so the record
                    ' carries no identification type.
                    Dim tmpCodTipoIdentificacao As Integer = RPessoal.Try("CodTipoIdentificacao", 0)
                    If (tmpCodTipoIdentificacao > 0) Then CodTipoIdentificacao = tmpCodTipoIdentificacao

                    ' A missing process number becomes "0" before the prefix is added.
                    Dim numProc As String = CStr(RPessoal.Try("NumProc", 0))
                    Dim codUtilizador As Long = 0

                    ' The code is built by text concatenation and then converted. For example,
                    ' prefix "1" with NumProc 245 gives "1245", which becomes 1245, and an empty
                    ' prefix gives 245. A non-numeric prefix or a result beyond the Long range
                    ' makes CLng throw, and the Catch below turns that into a failed response.
                    If (tpUtilizador = TipodeUtilizador.Professor) Then
                        codUtilizador = CLng(PrefixoNumProcProfessores & numProc)
                    Else
                        codUtilizador = CLng(PrefixoNumProcFuncionarios & numProc)
                    End If

                    ' A row with no user-table key is looked up with key 0.
                    Dim userNameInovar As String = mUserNameManager.TryGetLogin(RPessoal.Try(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores, 0))

                    ' Name, CF, locality and nationality each fill two positions of the
                    ' constructor. Missing birth, issue and expiry dates become 1 January 1900
                    ' instead of Nothing.
                    LObjsUtilizadores.Add(New objUtilizador(CF, tpUtilizador, RPessoal.Try(Of String)("Nome", ""), RPessoal.Try(Of String)("Nome", ""),
                                                            codUtilizador,
                                                            sexo,
                                                            RPessoal.Try(Of Date)("Data_Nas", New Date(1900, 1, 1)).Date, CF, RPessoal.Try(Of String)("Morada", ""),
                                                            CodigoPostal.Item3, CodigoPostal.Item1,
                                                            CodigoPostal.Item2, CodigoPostal.Item3, RPessoal.Try(Of String)("NumeroIdentificacao", ""),
                                                            RPessoal.Try(Of Date)("Data_Emi", New Date(1900, 1, 1)).Date, RPessoal.Try(Of Date)("Data_Val", New Date(1900, 1, 1)).Date, "",
                                                            RPessoal.Try(Of String)("Nacionalidade", ""), RPessoal.Try(Of String)("Nacionalidade", ""), RPessoal.Try(Of String)("TelemovelInstitucional", ""),
                                                            RPessoal.Try(Of String)("EmailInstitucional", ""),
                                                            Nothing, Nothing, Nothing, Nothing, 0, "", True, False, False, False, False, False, False, False, False, False, False, False, False, CodTipoIdentificacao, userNameInovar, RPessoal.Try(Of String)("MyBrivozaID", "")))

                Next

                ' Success is set only after every row has been converted.
                sucesso = True
            Catch ex As Exception
                ' If a row fails, the users built before it are still in LObjsUtilizadores and are
                ' returned together with sucesso False. ex.ToString includes the stack trace.
                sucesso = False
                mensagemErro = ex.ToString
            End Try

            Return New responseUtilizadores(sucesso, mensagemErro, LObjsUtilizadores)
        End Function

        ''' <summary>
        ''' Teacher-only variant, used when there is no personnel subsystem. Keys come from the
        ''' caller or from the teaching subsystems, and details come from the identity Professor
        ''' table. The date range is used only for EFA classes.
        ''' </summary>
        Private Function GetUtilizadores_SoDocentes(ByVal AnoLetivo As Integer, ByVal LFKDocentesParaFiltrar As List(Of Integer), ByVal DataInicioAnoLet As Date, ByVal DataFimAnoLetivo As Date) As responseUtilizadores
            Dim LObjsUtilizadores As New List(Of objUtilizador)
            Dim sucesso As Boolean = False
            Dim mensagemErro As String = ""
            Try

                Dim LPksDocentes As New List(Of Integer)

                ' Caller-supplied keys are used as they are, and no subsystem is queried.
                ' LPksDocentes then refers to the caller's own list.
                If (LFKDocentesParaFiltrar.Count > 0) Then
                    LPksDocentes = LFKDocentesParaFiltrar

                Else
                    ' The regular subsystem assigns a new list instead of merging into it, so it
                    ' has to run before the other subsystems. If it ran later, it would discard
                    ' the keys they had already collected.
                    If SubSistema.TemRegular Then
                        Dim query As String = "SELECT DISTINCT " & DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn.QualifiedName & " " & _
                                            "FROM " & DALENSINOBASICO.Tables.Turma & " INNER JOIN " & _
                                                DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " INNER JOIN " & _
                                                DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " INNER JOIN " & _
                                                DALENSINOBASICO.Tables.OfertaProfessor & " ON " & DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn.QualifiedName & " " & _
                                            "WHERE (" & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo) "

                        Dim RIDsRegular As DataTable = SQL.Q(BdItem.EF_Regular, query, SQL.Parameter("AnoLetivo", AnoLetivo))

                        LPksDocentes = RIDsRegular.Distinct("FK_Professor").ToList
                    End If

                    ' The vocational subsystem stores teachers in ProfessorTurno instead of
                    ' OfertaProfessor. Its keys are merged into the list rather than replacing it.
                    If SubSistema.TemProfissional(False) Then
                        Dim query As String = "SELECT DISTINCT " & BriteRix.DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " " & _
                                            "FROM " & BriteRix.DAL.Tables.Turma & " INNER JOIN " & _
                                                BriteRix.DAL.Tables.OfertaCurricular & " ON " & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName & " = " & BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " INNER JOIN " & _
                                                BriteRix.DAL.Tables.OfertaTurno & " ON " & BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " = " & BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " INNER JOIN " & _
                                                BriteRix.DAL.Tables.ProfessorTurno & " ON " & BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " = " & BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn.QualifiedName & " " & _
                                            "WHERE (" & BriteRix.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo) "

                        Dim r_prof As DataTable = SQL.Q(BdItem.EF_Profissional, query, SQL.Parameter("AnoLetivo", AnoLetivo))
                        For Each row As DataRow In r_prof.Rows
                            Dim codProfessor = row.Try("FK_Professor", 0)
                            ' The Contains check keeps each teacher key once across all
                            ' subsystems.
                            If Not LPksDocentes.Contains(codProfessor) Then
                                LPksDocentes.Add(codProfessor)
                            End If
                        Next
                    End If

                    ' Same join shape as the vocational subsystem, run against the
                    ' recurrent-education database.
                    If SubSistema.TemRecorrente() Then
                        Dim query As String = "SELECT DISTINCT " & InovarRecorrenteDAL.DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " " & _
                                            "FROM " & InovarRecorrenteDAL.DAL.Tables.Turma & " INNER JOIN " & _
                                                InovarRecorrenteDAL.DAL.Tables.OfertaCurricular & " ON " & InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.QualifiedName & " = " & InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " INNER JOIN " & _
                                                InovarRecorrenteDAL.DAL.Tables.OfertaTurno & " ON " & InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " = " & InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " INNER JOIN " & _
                                                InovarRecorrenteDAL.DAL.Tables.ProfessorTurno & " ON " & InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " = " & InovarRecorrenteDAL.DAL.ProfessorTurno.Fk_OfertaTurnoColumn.QualifiedName & " " & _
                                                "WHERE (" & InovarRecorrenteDAL.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo) "

                        Dim RIDsRegular As DataTable = SQL.Q(BdItem.EF_Recorrente, query, SQL.Parameter("AnoLetivo", AnoLetivo))

                        For Each row As DataRow In RIDsRegular.Rows
                            Dim codProfessor = row.Try("FK_Professor", 0)
                            If Not LPksDocentes.Contains(codProfessor) Then
                                LPksDocentes.Add(codProfessor)
                            End If
                        Next
                    End If

                    ' EFA classes are not selected by academic year here. They are picked when
                    ' their start date falls inside the caller's date range. Both branches alias
                    ' the key as FKProfessor so the UNION merges them and the loop reads a single
                    ' column name. The second branch stores Inicio as text and converts it with
                    ' SQL Server style 105 (dd-mm-yyyy).
                    If SubSistema.TemEfa Then
                        Dim utilServices = New UtilService
                        Dim query As String = "SELECT DISTINCT IdDocenteMediador AS FKProfessor " & _
                                            "FROM EFA_Turma " & _
                                          "WHERE (" & utilServices.SQLIsBetweenParam("Inicio", "DataInicioAnoLet", "DataFimAnoLetivo") & ") " & _
                                          "UNION " & _
                                            "SELECT DISTINCT IdProfessor AS FKProfessor " & _
                                            "FROM EFA_TurmaModuloProfessor " & _
                                          "WHERE (" & utilServices.SQLIsBetweenParam("convert(date, Inicio, 105)", "DataInicioAnoLet", "DataFimAnoLetivo") & ") "

                        ' Both bounds are passed as date-only values to match the date ranges
                        ' built by the caller.
                        Dim r_efa As DataTable = SQL.Q(BdItem.EF_EFA, query, SQL.Parameter("DataInicioAnoLet", DataInicioAnoLet.Date),
                                           SQL.Parameter("DataFimAnoLetivo", DataFimAnoLetivo.Date))

                        For Each row As DataRow In r_efa.Rows
                            Dim codProfessor = row.Try("FKProfessor", 0)
                            If Not LPksDocentes.Contains(codProfessor) Then
                                LPksDocentes.Add(codProfessor)
                            End If
                        Next
                    End If
                End If

                ' With no keys there is nothing to load, and the method returns success with an
                ' empty list.
                If LPksDocentes.Count > 0 Then
                    'Aproveitamento o UserName so para o UserNamePessoa.. e com isto pode-se padronizar os logins entre o SIGE e o INOVAR
                    Dim query As String = "SELECT " & DALIDENT.Professor.Pk_ProfessorColumn.QualifiedName & ", " & DALIDENT.Professor.NumeroContribuinteColumn.QualifiedName & ", " _
                                          & DALIDENT.Professor.NomeColumn.QualifiedName & ", " & DALIDENT.Professor.EmailColumn.QualifiedName & ", " _
                          & DALIDENT.Professor.NumIDColumn.QualifiedName & ", " & DALIDENT.Professor.TelefoneColumn.QualifiedName & ", " & DALIDENT.Professor.Columns.NumeroDeProcesso & " " _
                                          & "FROM " & DALIDENT.Tables.Professor & " " & _
                                          "WHERE (" & DALIDENT.Professor.Pk_ProfessorColumn.QualifiedName & " IN " & UtilService.BuildIN(LPksDocentes, "") & ")"

                    ' A key with no Professor row produces no user. The output follows the order
                    ' of this result, not the order of the keys.
                    Dim RDocentes = SQL.Q(BdItem.Ident, query, SQL.EmptyParam)

                    'obter logins
                    Dim mUserNameManager = UserNameManager.FromDocentes(LPksDocentes)

                    ' Every teacher here gets type Professor and undetermined sex. Address, postal
                    ' code, nationality and document dates are left empty. Phone and email come
                    ' from the Professor row.
                    For Each RDocente As DataRow In RDocentes.Rows
                        Dim NContribuinte As String = RDocente.Try(Of String)("NumeroContribuinte", "0")
                        Dim tpUtilizador As TipodeUtilizador = TipodeUtilizador.Professor
                        Dim sexo As TipodeSexo = TipodeSexo.Indefinido
                        Dim codUtilizador As Long = 0

                        Dim userNameInovar = mUserNameManager.TryGetLogin(RDocente.Try(DALIDENT.Professor.Columns.Pk_Professor, 0))

                        Dim NumProc As Integer = RDocente.Try("NumeroDeProcesso", 0)

                        ' The process number is used without any prefix, unlike the personnel
                        ' path. Zero, negative or missing values all become 0.
                        codUtilizador = If(NumProc > 0, NumProc, 0)

                        LObjsUtilizadores.Add(New objUtilizador(NContribuinte, tpUtilizador, RDocente.Try(Of String)("Nome", ""), RDocente.Try(Of String)("Nome", ""),
                                                                codUtilizador, sexo, Nothing, NContribuinte, "",
                                                                "", "",
                                                                "", "", RDocente.Try(Of String)("NumID", ""),
                                                                Nothing, Nothing, "", "", "", RDocente.Try(Of String)("Telefone", ""),
                                                                RDocente.Try(Of String)("Email", ""), Nothing, Nothing, Nothing, Nothing, 0, "", True, False, False, False, False, False, False, False, False, False, False, False, False, Nothing, userNameInovar, "")) 'Vai true porque por Inovar APE são todos prof
                    Next
                End If

                sucesso = True
            Catch ex As Exception
                sucesso = False
                mensagemErro = ex.ToString
            End Try

            ' As in the personnel path, a failure returns the users built so far together with
            ' sucesso False.
            Return New responseUtilizadores(sucesso, mensagemErro, LObjsUtilizadores)
        End Function

#End Region

        ''' <summary>
        ''' Returns (Codigo, CP3, Localidade) for a postal-code id from the table loaded by the
        ''' caller. It returns three empty strings when the id is zero or not present.
        ''' </summary>
        Private Function GetCodigoPostal(ByVal PK As Integer, ByVal DT As DataTable) As Tuple(Of String, String, String)
            If (PK = 0) Then Return New Tuple(Of String, String, String)("", "", "")

            ' PK is an Integer, so the filter expression is always a numeric comparison. If
            ' several rows match, only the first is used.
            Dim RCodPostal() As DataRow = DT.Select("Id = " & PK & "")

            If (IsNothing(RCodPostal) OrElse RCodPostal.Count < 1) Then
                Return New Tuple(Of String, String, String)("", "", "")
            Else
                Return New Tuple(Of String, String, String)(RCodPostal(0).Try(Of String)("Codigo", ""), RCodPostal(0).Try(Of String)("CP3", ""), RCodPostal(0).Try(Of String)("Localidade", ""))
            End If
        End Function

        ''' <summary>
        ''' ListaPks is ByRef so the caller's variable receives the new list. It is replaced only
        ''' when at least one record matches, otherwise it stays as passed in.
        ''' </summary>
        Private Sub MapNifsEmPks(ByRef ListaPks As List(Of Integer), NIF As String, TipoUtilizador As String)

            ' With the personnel subsystem the NIF is matched against the Cf column, giving
            ' Pessoal keys. Otherwise it is matched in the identity tables, giving Professor keys.
            ' This matches the kind of key each branch of the caller consumes.
            If (SubSistema.TemPessoal) Then
                Dim ListaNifs As New List(Of Integer)
                ' A non-numeric NIF adds nothing, so no query runs and the caller returns an empty
                ' list. A numeric string beyond the Integer range makes CInt throw, and the
                ' caller's Catch reports that as a failure.
                If (IsNumeric(NIF)) Then ListaNifs.Add(CInt(NIF))

                If ListaNifs.Count > 0 Then
                    Dim query As String = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " " & _
                                         "FROM " & DALPESSOAL.Tables.Pessoal & " " & _
                                         "WHERE (" & DALPESSOAL.Pessoal.CfColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaNifs, "") & ") "
                    Dim RPks As DataTable = SQL.Q(BdItem.Pessoal, query, SQL.EmptyParam)


                    ' Several personnel records sharing one NIF all contribute a key, deduplicated
                    ' by Distinct.
                    If RPks.Rows.Count > 0 Then
                        ListaPks = RPks.Distinct("Pk_Pessoal").ToList
                    End If
                End If
            ElseIf (TipoUtilizador = "P") Then
                'Se passar aqui e como prof
                'Se não descobrir prof pelo nif  é porque nunca foi prof.
                Dim query As String = "SELECT " & DALIDENT.Professor.Pk_ProfessorColumn.QualifiedName & " " & _
                                    "FROM " & DALIDENT.Tables.Professor & " " & _
                                    "WHERE (" & DALIDENT.Professor.NumeroContribuinteColumn.QualifiedName & " = @NIF) "
                ' This lookup runs only when TipoUtilizador is "P". Any other type leaves the list
                ' empty, so without the personnel subsystem the caller returns an empty,
                ' successful response.
                Dim RPks As DataTable = SQL.Q(BdItem.Ident, query, SQL.Parameter("NIF", NIF))

                ' Every Professor row with this NIF contributes its key, deduplicated by Distinct.
                If RPks.Rows.Count > 0 Then
                    ListaPks = RPks.Distinct("Pk_Professor").ToList
                End If
            End If

        End Sub

    End Class

End Namespace
