' Defines the fixed SubSistema values, each wrapping an AppItem that can be converted to its
' BdItem, plus shared checks that report which modules the installation has. Most checks either
' read a flag from the application settings or probe a database: they call CanConnectTo first,
' then construct data-access objects for id 1, and any exception counts as absent. The first
' answer for each key is cached in mapaExistencias for the life of the process. Only
' TemProfissional can be told to probe again, and SetForcedValue overwrites the cache directly.
' ProfissionalAbandonou builds on TemProfissional and keeps its own cached licence answer in
' licencaApps.
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports System.Data
Imports InovarDal.DataAcessFactorys

Public Class SubSistema

#Region "Subsistemas"

    ''' <summary>
    ''' The applications whose timetable rows, school years and databases the services tell apart.
    ''' </summary>
    Public Shared ReadOnly Galmelio As New SubSistema(AppItem.Galmelio)
    Public Shared ReadOnly Profissional As New SubSistema(AppItem.Profissional)
    Public Shared ReadOnly Recorrente As New SubSistema(AppItem.Recorrente)
    Public Shared ReadOnly Encomendas As New SubSistema(AppItem.Encomendas)

    ''' <summary>
    ''' The author recorded for a change made on behalf of every subsystem rather than by a user (the school
    ''' year's period set-up copied to each class).
    ''' </summary>
    Public Const Any As String = "Any"

    ''' <summary>
    ''' The application code (AplicacaoOrigem) of the subsystem.
    ''' </summary>
    Public ReadOnly Property App As AppItem

    ''' <summary>
    ''' The constructor is private, so the four shared fields above are the only instances.
    ''' </summary>
    Private Sub New(app As AppItem)
        Me.App = app
    End Sub

    ''' <summary>
    ''' The subsystem's database, for SQL.Q and the services that take a BdItem.
    ''' </summary>
    Public Shared Widening Operator CType(s As SubSistema) As BdItem
        ' Maps the subsystem to its database, so Galmelio gives BdItem.Galmelio. Encomendas
        ' matches no case and reaches the InvalidCastException.
        Select Case s.App
            Case AppItem.Galmelio
                Return BdItem.Galmelio
            Case AppItem.Profissional
                Return BdItem.Profissional
            Case AppItem.Recorrente
                Return BdItem.Recorrente
        End Select
        Throw New InvalidCastException("The subsystem " & s.App.ToString() & " has no database of its own.")
    End Operator

#End Region

#Region "Chaves de configuração Web.config mais informação adicional"

    ''' <summary>
    ''' These are cache keys in mapaExistencias, not setting names: ELicenciatura reads the setting
    ''' Licenciatura but caches the result under licenciatura. The sase_miretec answer is cached
    ''' apart from sase.
    ''' </summary>
    Private Const licenciaturaKey As String = "licenciatura"
    Private Const artisticoKey As String = "artistico"
    Private Const regularKey As String = "regular"
    Private Const profissionalKey As String = "profissional"
    Private Const recorrenteKey As String = "recorrente"
    Private Const efaKey As String = "efa"
    Private Const saseKey As String = "sase"
    Private Const sase_miretecKey As String = "sase_miretec"
    Private Const pessoalKey As String = "galmelio_pessoal"
    Private Const contabilidadeKey As String = "galmelio_contabilidade"

#End Region

    ''' <summary>
    ''' licencaApps holds only the Profissional abandon answer, while mapaExistencias holds one
    ''' presence answer per key. Both are shared and never emptied, so an answer stays until the
    ''' process restarts or something overwrites it.
    ''' </summary>
    Private Shared licencaApps As New Dictionary(Of AppItem, Boolean)
    Private Shared mapaExistencias As New Dictionary(Of String, Boolean)

    ''' <summary>
    ''' Overwrites the cached answer, so the matching Tem check returns v without probing. For
    ''' example, SetForcedValue(AppItem.Efa, False) makes TemEfa return False without calling
    ''' CanConnectTo. Any other AppItem, such as Galmelio, is ignored, and licenciatura, artistico
    ''' and sase_miretec cannot be forced here.
    ''' </summary>
    Public Shared Sub SetForcedValue(app As AppItem, v As Boolean)
        Select Case app
            Case AppItem.Regular
                mapaExistencias(SubSistema.regularKey) = v
            Case AppItem.Profissional
                mapaExistencias(SubSistema.profissionalKey) = v
            Case AppItem.Recorrente
                mapaExistencias(SubSistema.recorrenteKey) = v
            Case AppItem.Efa
                mapaExistencias(SubSistema.efaKey) = v
            Case AppItem.Sase
                mapaExistencias(SubSistema.saseKey) = v
            Case AppItem.Pessoal
                mapaExistencias(SubSistema.pessoalKey) = v
            Case AppItem.Contabilidade
                mapaExistencias(SubSistema.contabilidadeKey) = v
        End Select
    End Sub


    Public Shared Function ELicenciatura() As Boolean

        If Not (mapaExistencias.ContainsKey(licenciaturaKey)) Then
            Try

                Dim liItemFromWebConfig As String = System.Configuration.ConfigurationManager.AppSettings("Licenciatura")

                ' The flag is on only when the lowercased setting is exactly "true" or "1". "True"
                ' passes, but " 1", "yes" or a missing setting give False, because nothing is
                ' trimmed.
                mapaExistencias(licenciaturaKey) = _
                    Not String.IsNullOrWhiteSpace(liItemFromWebConfig) AndAlso _
                        New String() {"true", "1"}.Contains(liItemFromWebConfig.ToLower())
            Catch ex As Exception
                ' A failure while reading the setting is cached as False and never retried.
                mapaExistencias(licenciaturaKey) = False
            End Try
        End If

        Return mapaExistencias(licenciaturaKey)
    End Function

    ''' <summary>
    ''' Follows the same rule as ELicenciatura, but reads the TemEnsinoArtistico setting.
    ''' </summary>
    Public Shared Function TemArtistico() As Boolean

        If Not (mapaExistencias.ContainsKey(artisticoKey)) Then
            Try

                Dim liItemFromWebConfig As String = System.Configuration.ConfigurationManager.AppSettings("TemEnsinoArtistico")

                mapaExistencias(artisticoKey) = _
                    Not String.IsNullOrWhiteSpace(liItemFromWebConfig) AndAlso _
                        New String() {"true", "1"}.Contains(liItemFromWebConfig.ToLower())
            Catch ex As Exception
                mapaExistencias(artisticoKey) = False
            End Try
        End If

        Return mapaExistencias(artisticoKey)
    End Function

    Public Shared Function TemRegular() As Boolean

        If Not (mapaExistencias.ContainsKey(regularKey)) Then
            Try

                ' An unreachable database is cached as False, so later calls return at once
                ' without trying to connect again.
                If Not CanConnectTo(BdItem.Regular) Then
                    mapaExistencias(regularKey) = False
                    Return False
                End If

                ' The probe passes once these constructors return. Any exception they raise falls
                ' to the Catch and caches False.
                Dim vTeste As New GalmelioDal.DALENSINOBASICO.Versao(1)
                Dim tTeste As New GalmelioDal.DALENSINOBASICO.Turma(1)
                Dim tMatTeste As New GalmelioDal.DALENSINOBASICO.Matricula(1)
                mapaExistencias(regularKey) = True

            Catch ex As Exception
                mapaExistencias(regularKey) = False
            End Try
        End If

        Return mapaExistencias(regularKey)
    End Function

    ''' <summary>
    ''' Reports whether the newest Profissional licence is in the Abandonou state. The refresh flag
    ''' re-reads the licence but not TemProfissional, whose cached answer is used as it stands.
    ''' </summary>
    Public Shared Function ProfissionalAbandonou(Optional refresh As Boolean = False) As Boolean

        ' Without the Profissional module, False is stored and returned on every call, even when
        ' refresh is set.
        If Not TemProfissional() Then
            licencaApps(AppItem.Profissional) = False
            Return licencaApps(AppItem.Profissional)
        End If

        If Not (licencaApps.ContainsKey(AppItem.Profissional)) OrElse refresh Then

            Try

                ' Setting False first means that no licence row, or any state other than
                ' Abandonou, leaves the answer False.
                licencaApps(AppItem.Profissional) = False

                Dim rows As System.Data.DataTable

                ' Takes the licence rows of school 1 ordered by highest Versao first, and only the
                ' first row is read.
                rows = _
                    BriteRix.DAL.DB.Select(BriteRix.DAL.LicencaWeb.Columns.Licenca) _
                    .From(BriteRix.DAL.LicencaWeb.Schema) _
                    .Where(BriteRix.DAL.LicencaWeb.Columns.Fk_Escola).IsEqualTo(1) _
                    .OrderDesc(BriteRix.DAL.LicencaWeb.Columns.Versao) _
                    .ExecuteDataSet().Tables(0)

                If rows.Rows.Count > 0 Then
                    Dim licencaStr As String
                    licencaStr = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(rows.Rows(0), "Licenca", "")
                    Dim lic = New BriteRix.LicenseWeb(licencaStr)
                    Select Case lic.LicenseState
                        Case BriteRix.LicenseWeb.State.Abandonou ' caso abandonou
                            licencaApps(AppItem.Profissional) = True
                        Case Else 'caso licença OK
                    End Select
                End If

            Catch ex As Exception
                licencaApps(AppItem.Profissional) = False
            End Try

        End If

        Return licencaApps(AppItem.Profissional)
    End Function

    ''' <summary>
    ''' RefrescaEstado = true -> caso o utilizador tenha dado uma licença ou alterado na hora, pode-se forçar
    ''' </summary>
    Public Shared Function TemProfissional(Optional RefrescaEstado As Boolean = False) As Boolean

        ' A call with RefrescaEstado set re-runs the whole probe and licence check and replaces
        ' the cached answer.
        If Not (mapaExistencias.ContainsKey(profissionalKey)) OrElse RefrescaEstado Then
            Try

                If Not CanConnectTo(BdItem.Profissional) Then
                    mapaExistencias(profissionalKey) = False
                    Return False
                End If

                Dim vTeste As New BriteRix.DAL.Turma(1)
                Dim tmatTest As New BriteRix.DAL.Matricula(1)

                ''verificar se a licença não está expirada	

                Dim temLicencaComAcesso As Boolean = False

                Dim rows As System.Data.DataTable
                rows = _
                    BriteRix.DAL.DB.Select(BriteRix.DAL.LicencaWeb.Columns.Licenca) _
                    .From(BriteRix.DAL.LicencaWeb.Schema) _
                    .Where(BriteRix.DAL.LicencaWeb.Columns.Fk_Escola).IsEqualTo(1) _
                    .OrderDesc(BriteRix.DAL.LicencaWeb.Columns.Versao) _
                    .ExecuteDataSet().Tables(0)

                If rows.Rows.Count > 0 Then
                    Dim licencaStr As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(rows.Rows(0), "Licenca", "")
                    Dim lic As New BriteRix.LicenseWeb(licencaStr)

                    ' Access is granted when the state is DadosCarregados or AcabouOuVaiAcabar and
                    ' the end date is today or later, or when the state is Abandonou. Any other
                    ' state, or no licence row, gives False. Comparing .Date drops the time, so a
                    ' licence ending today still counts and one that ended yesterday does not.
                    ' Counting Abandonou as access is what lets ProfissionalAbandonou get past its
                    ' TemProfissional check.
                    Select Case lic.LicenseState
                        Case BriteRix.LicenseWeb.State.DadosCarregados, BriteRix.LicenseWeb.State.AcabouOuVaiAcabar
                            If Not (lic.StateEndDate.Date < Date.Now.Date) Then temLicencaComAcesso = True
                        Case BriteRix.LicenseWeb.State.Abandonou
                            temLicencaComAcesso = True
                    End Select

                End If

                If Not temLicencaComAcesso Then
                    mapaExistencias(profissionalKey) = False
                Else
                    mapaExistencias(profissionalKey) = True
                End If

            Catch ex As Exception
                mapaExistencias(profissionalKey) = False
            End Try

        End If

        Return mapaExistencias(profissionalKey)
    End Function

    Public Shared Function TemRecorrente() As Boolean

        If Not (mapaExistencias.ContainsKey(recorrenteKey)) Then
            Try

                If Not CanConnectTo(BdItem.Recorrente) Then
                    mapaExistencias(recorrenteKey) = False
                    Return False
                End If

                ' Recorrente counts as present only when all five constructors return without
                ' throwing.
                Dim vTeste1 As New GalmelioRecorrenteDAL.DAL.VersaoWeb(1)
                Dim vTeste As New GalmelioRecorrenteDAL.DAL.Turma(1)
                Dim tTest As New GalmelioRecorrenteDAL.DAL.Matricula(1)
                Dim configTeste As New GalmelioRecorrenteDAL.DAL.Configuracao(1)
                Dim encTeste As New GalmelioRecorrenteDAL.DAL.EncarregadoEducacao(1)
                mapaExistencias(recorrenteKey) = True

            Catch ex As Exception
                mapaExistencias(recorrenteKey) = False
            End Try
        End If

        Return mapaExistencias(recorrenteKey)
    End Function

    Public Shared Function TemEfa() As Boolean

        If Not (mapaExistencias.ContainsKey(efaKey)) Then
            Try

                If Not CanConnectTo(BdItem.EFA) Then
                    mapaExistencias(efaKey) = False
                    Return False
                End If

                ' The EFA objects are fetched through the factory instead of constructors, and
                ' either call throwing caches False.
                Dim vTeste As GalmelioDal.EFAOrmModel.Turma = EFAFactory.GetTurmaById(1)
                Dim tTest As GalmelioDal.EFAOrmModel.Matricula = EFAFactory.GetMatriculaById(1)
                mapaExistencias(efaKey) = True

            Catch ex As Exception
                mapaExistencias(efaKey) = False
            End Try
        End If

        Return mapaExistencias(efaKey)
    End Function

    Public Shared Function TemSase() As Boolean

        If Not (mapaExistencias.ContainsKey(saseKey)) Then
            Try

                If Not CanConnectTo(BdItem.Sase) Then
                    mapaExistencias(saseKey) = False
                    Return False
                End If

                ' Constructing the AnoLectivo with id 1 is the whole Sase probe.
                Dim teste As New GalmelioDal.DALSASE.AnoLectivo(1)
                mapaExistencias(saseKey) = True

            Catch ex As Exception
                mapaExistencias(saseKey) = False
            End Try
        End If

        Return mapaExistencias(saseKey)
    End Function

    ''' <summary>
    ''' The answer is cached under its own key, so a TemSase answer, whether forced or probed, never
    ''' decides this one.
    ''' </summary>
    Public Shared Function TemSaseMiretec() As Boolean

        If Not (mapaExistencias.ContainsKey(sase_miretecKey)) Then
            Try

                ' The miretec check uses the Sase database. It passes when the Agrupamento
                ' query runs without error, and the returned table is not used.
                If Not CanConnectTo(BdItem.Sase) Then
                    mapaExistencias(sase_miretecKey) = False
                    Return False
                End If

                Dim tabela = Q(BdItem.Sase, "select IDAgrupamento from Agrupamento", EmptyParam)
                mapaExistencias(sase_miretecKey) = True

            Catch ex As Exception
                mapaExistencias(sase_miretecKey) = False
            End Try
        End If

        Return mapaExistencias(sase_miretecKey)
    End Function

    Public Shared Function TemPessoal() As Boolean

        If Not (mapaExistencias.ContainsKey(pessoalKey)) Then
            Try

                If Not CanConnectTo(BdItem.Pessoal) Then
                    mapaExistencias(pessoalKey) = False
                    Return False
                End If

                ' All four constructors must return without throwing for the module to count as
                ' present.
                Dim test1 As New GalmelioDal.DALPESSOAL.Pessoal(1)
                Dim test2 As New GalmelioDal.DALPESSOAL.Vencimento(1)
                Dim test4 As New GalmelioDal.DALPESSOAL.TabelaRubrica(1)
                Dim test5 As New GalmelioDal.DALPESSOAL.Config(1)
                mapaExistencias(pessoalKey) = True

            Catch ex As Exception
                mapaExistencias(pessoalKey) = False
            End Try
        End If

        Return mapaExistencias(pessoalKey)
    End Function

    ''' <summary>
    ''' Not cached, and no CanConnectTo check is made. Every call re-runs two of the Pessoal probes
    ''' and returns the full text of the exception they raise, or an empty string when both succeed.
    ''' </summary>
    Public Shared Function TemPessoal_Erro_APP() As String

        Dim erroMsg = ""
        Try
            Dim test4 As New GalmelioDal.DALPESSOAL.TabelaRubrica(1)
            Dim test5 As New GalmelioDal.DALPESSOAL.Config(1)
        Catch ex As Exception
            erroMsg = ex.ToString
        End Try

        Return erroMsg
    End Function

    Public Shared Function TemContabilidade() As Boolean

        If Not (mapaExistencias.ContainsKey(contabilidadeKey)) Then
            Try

                If Not CanConnectTo(BdItem.Contabilidade) Then
                    mapaExistencias(contabilidadeKey) = False
                    Return False
                End If

                ' This one constructor is the whole Contabilidade probe.
                Dim test1 As New ContabilidadeDAL.DALContab.M_Encargo(1)
                mapaExistencias(contabilidadeKey) = True

            Catch ex As Exception
                mapaExistencias(contabilidadeKey) = False
            End Try
        End If

        Return mapaExistencias(contabilidadeKey)
    End Function

End Class
