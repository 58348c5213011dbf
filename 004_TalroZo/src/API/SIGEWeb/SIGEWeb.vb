' Serves the SIGEWeb API with student and staff photos and with escalão lists, each wrapped in a
' response object that carries a success flag and, on failure, the full exception text instead of
' throwing. It also holds helpers for that API: change-date checks, postal-code joining and an SQL
' date filter. EscolasFinder loads every school once when built and is then handed to
' TurmasFinder, which keeps each turma it has built under its external ID so later requests for
' that ID skip the database. UserNameManager turns professor, user or student keys into a login
' map, but only when AuthHub or an LDAP membership provider is in use.
Imports System.ComponentModel
Imports InovarDal
Imports InovarDal.DALIDENT
Imports Subsonic
Imports InovarDal.SubSonicHelper.DataBaseName
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports TalroZo.Pessoal
Imports DTOs.APIDTOs.Inovar360Modelsp
Imports i9.Services
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports DTOs
Imports TalroZo.DALDTOs
Imports InovarDal.DALMISI
Imports TalroZo.Relatorios.Impressao
Imports TalroZo.Relatorios.Impressao.classes
Imports TalroZo.Relatorios.Impressao.DTO

Namespace API.SIGEWeb

    Public Class Fotos

        ''' <summary>
        ''' Chooses the source by TipoUser: students are found by numeric key, anyone else by NIF in
        ''' the staff module. A person with no photo still gives Response True with ImagemFoto
        ''' Nothing, so callers must check both.
        ''' </summary>
        Public Function GetFoto(ExternalID As String, TipoUser As TipodeUtilizador) As responseFoto

            Dim Foto As objFoto = Nothing
            Dim response As Boolean = False
            Dim message As String = ""

            Try

                If TipoUser = TipodeUtilizador.Aluno Then
                    ' CInt throws on a non-numeric ExternalID; the Catch below turns that into
                    ' Response False with the exception text.
                    Dim alunoVb As Byte() = (New EnsinoBasico.ImagensService).GetFotoAluno(CInt(ExternalID))

                    If alunoVb IsNot Nothing Then
                        Foto = New objFoto(alunoVb)
                    End If
                Else

                    ' Without the staff module no lookup is tried, so non-student requests end
                    ' with Response True and no photo.
                    If SubSistema.TemPessoal() Then
                        Dim FkPessoal = (New PessoalService()).GetPKPessoalPeloNIF(ExternalID, "")
                        ' A key of 0 means no staff record matched the NIF, so no photo read is
                        ' attempted.
                        If FkPessoal <> 0 Then
                            Dim pessoalFoto As Byte() = (New Pessoal.ImagensService).GetFotoPessoal(FkPessoal)
                            If pessoalFoto IsNot Nothing Then
                                Foto = New objFoto(pessoalFoto)
                            End If
                        End If
                    End If

                End If

                response = True
            Catch ex As Exception
                response = False
                ' ToString keeps the exception type and stack trace, not just the message.
                message = ex.ToString()
            End Try

            Return New responseFoto(response, message, Foto)

        End Function


    End Class

    Public Class objFoto
        Public Property Foto As Byte()
        Public Sub New(Foto As Byte())
            Me.Foto = Foto
        End Sub
    End Class

    Public Class responseFoto
        Public Property Response As Boolean
        Public Property Message As String
        Public Property ImagemFoto As objFoto
        Public Sub New(Response As Boolean, Message As String, ImagemFoto As objFoto)
            Me.Response = Response
            Me.Message = Message
            Me.ImagemFoto = ImagemFoto
        End Sub


    End Class

    Friend Class Helpers

        ''' <summary>
        ''' Treats a missing date or one in year 1900 as unknown and reports it as changed, so such
        ''' records are never skipped. Otherwise only calendar days are compared: a change made
        ''' earlier on the same day as dataComparar still returns True.
        ''' </summary>
        Friend Shared Function CheckIfRegistoAlterado(dataComparar As DateTime, dataAlt As DateTime?)
            Return If(dataAlt.HasValue AndAlso dataAlt.Value.Year <> 1900, dataAlt.Value.Date >= dataComparar.Date, True)
        End Function

        ''' <summary>
        ''' Short-circuits on the first date that counts as changed; an empty argument list returns
        ''' False.
        ''' </summary>
        Friend Shared Function CheckIfAnyRegistoAlterado(dataComparar As DateTime, ParamArray datasAlt As DateTime?())
            For Each dataAlt As DateTime? In datasAlt
                If CheckIfRegistoAlterado(dataComparar, dataAlt) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Joins the two postal-code parts with a hyphen, trimming only the second: "4000" and "
        ''' 123 " give "4000-123", while a blank second part returns the first unchanged.
        ''' </summary>
        Friend Shared Function BuildCodigoPostal(cp4 As String, cp3 As String) As String
            Dim codigoPostal As String = cp4

            If (Not String.IsNullOrWhiteSpace(cp3)) Then
                codigoPostal &= "-" & Trim(cp3)
            End If

            Return codigoPostal
        End Function

        Friend Shared Function GetFiltroIntervaloTurmaEFA() As String
            Dim utilService As UtilService = New UtilService()
            Dim sqlLess = utilService.SQLDateLess("Inicio", "@DataFimAnoLetivo")
            Dim sqlGreater = utilService.SQLDateGreater("Fim", "@DataInicioAnoLetivo")

            Return String.Format(" ({0} AND {1}) ", sqlLess, sqlGreater)
        End Function

    End Class


    Public Class EscolasFinder

        ''' <summary>
        ''' Built from every school row at construction; later changes to the schools table are not
        ''' seen by this instance.
        ''' </summary>
        Private _finder As ILookup(Of Integer, EscolasAgrupamento)

        Public Sub New()
            _finder = (New EscolasAgrupamentoCollection()).Load().ToList().ToLookup(Function(x) x.Pk_EscolaAgrupamento)
        End Sub

        ''' <summary>
        ''' Never returns Nothing: an unknown key gives an Escola with empty name, empty
        ''' abbreviation and CodMisi 0.
        ''' </summary>
        Public Function GetEscola(idEscolaAgrupamento As Integer) As Escola
            If _finder Is Nothing Then Return New Escola()

            Dim escola = _finder(idEscolaAgrupamento).FirstOrDefault()

            If escola Is Nothing Then Return New Escola()

            Return New Escola() With {
                .CodMisi = escola.CodigoEscolaMISI,
                .Nome = escola.NomeEscola,
                .Abreviatura = escola.Sigla
            }
        End Function


        Public Class Escola
            Public Property Nome As String = ""
            Public Property CodMisi As Integer = 0
            Public Property Abreviatura As String = ""
        End Class

    End Class

    Public Class TurmasFinder

        ''' <summary>
        ''' Keyed by the prefixed external ID, for example PrefixoRegular followed by the turma key,
        ''' so the same number in different turma types does not collide.
        ''' </summary>
        Private _finder As New Dictionary(Of String, objTurma)

        Public Function TryGetTurmasProfissional(pksTurmas As List(Of Integer), AnoLetivo As Integer, EscolasFinder As EscolasFinder, DictProfessores As Dictionary(Of Integer, String)) As List(Of objTurma)
            If pksTurmas Is Nothing OrElse Not pksTurmas.Any() Then Return New List(Of objTurma)()
            ' Prefixes each key with the type marker and removes duplicates before lookup, so
            ' repeated keys produce one turma.
            Dim externalIDs = pksTurmas.Select(Function(x) Turmas.PrefixoProfissional & x.ToString()).Distinct().ToList()

            Return TryGetTurmas(externalIDs, Function(x) TryGetTurmaProfissional(x, AnoLetivo, EscolasFinder, DictProfessores))
        End Function

        Public Function TryGetTurmasRecorrente(pksTurmas As List(Of Integer), AnoLetivo As Integer, DictProfessores As Dictionary(Of Integer, String)) As List(Of objTurma)
            If pksTurmas Is Nothing OrElse Not pksTurmas.Any() Then Return New List(Of objTurma)()
            Dim externalIDs = pksTurmas.Select(Function(x) Turmas.PrefixoRecorrente & x.ToString()).Distinct().ToList()

            Return TryGetTurmas(externalIDs, Function(x) TryGetTurmaRecorrente(x, AnoLetivo, DictProfessores))
        End Function

        Public Function TryGetTurmasRegular(pksTurmas As List(Of Integer), AnoLetivo As Integer, EscolasFinder As EscolasFinder, LAnos As List(Of NomeAnoEscolar), LNiveis As List(Of DALMISI.NivelEnsino), DictProfessores As Dictionary(Of Integer, String)) As List(Of objTurma)
            If pksTurmas Is Nothing OrElse Not pksTurmas.Any() Then Return New List(Of objTurma)()
            Dim externalIDs = pksTurmas.Select(Function(x) Turmas.PrefixoRegular & x.ToString()).Distinct().ToList()

            Return TryGetTurmas(externalIDs, Function(x) TryGetTurmaRegular(x, AnoLetivo, EscolasFinder, LAnos, LNiveis, DictProfessores))
        End Function

        ''' <summary>
        ''' Keeps input order and drops any ID for which neither the cache nor getTurmaAction yields
        ''' a turma.
        ''' </summary>
        Public Function TryGetTurmas(externalIDs As List(Of String), getTurmaAction As Func(Of String, objTurma)) As List(Of objTurma)
            Dim listaTurmas As New List(Of objTurma)
            Dim funcTurmas As New Turmas()

            For Each extID In externalIDs
                Dim tur = TryGetTurma(extID, getTurmaAction)
                If tur IsNot Nothing Then listaTurmas.Add(tur)
            Next

            Return listaTurmas
        End Function

        Public Function TryGetTurma(externalID As String) As objTurma
            If _finder.ContainsKey(externalID) Then Return _finder(externalID)
            Return Nothing
        End Function
        ''' <summary>
        ''' Cache first, then the loader; a loaded turma is stored under its own ExternalID, so it
        ''' is served from the cache next time only if that matches the ID requested.
        ''' </summary>
        Public Function TryGetTurma(externalID As String, getTurmaAction As Func(Of String, objTurma)) As objTurma

            If _finder.ContainsKey(externalID) Then Return _finder(externalID)
            If getTurmaAction Is Nothing Then Return Nothing

            Dim tur = getTurmaAction(externalID)

            If tur IsNot Nothing Then _finder(tur.ExternalID) = tur

            Return tur
        End Function

        ''' <summary>
        ''' GetTurmas_Regular fills the list for the given external ID; only its first entry is
        ''' kept, and an empty list yields Nothing.
        ''' </summary>
        Public Function TryGetTurmaRegular(externalId As String, AnoLetivo As Integer, EscolasFinder As EscolasFinder, LAnos As List(Of NomeAnoEscolar), LNiveis As List(Of DALMISI.NivelEnsino), DictProfessores As Dictionary(Of Integer, String)) As objTurma
            Dim T As New Turmas()
            Dim TurmasObj As New List(Of objTurma)

            T.GetTurmas_Regular(TurmasObj, AnoLetivo, externalId, LAnos, EscolasFinder, LNiveis, DictProfessores)

            Return TurmasObj.FirstOrDefault()
        End Function

        Public Function TryGetTurmaProfissional(externalId As String, AnoLetivo As Integer, EscolasFinder As EscolasFinder, DictProfessores As Dictionary(Of Integer, String)) As objTurma
            Dim T As New Turmas()
            Dim TurmasObj As New List(Of objTurma)

            T.GetTurmas_Profissional(TurmasObj, AnoLetivo, externalId, EscolasFinder, DictProfessores)

            Return TurmasObj.FirstOrDefault()
        End Function

        Public Function TryGetTurmaRecorrente(externalId As String, AnoLetivo As Integer, DictProfessores As Dictionary(Of Integer, String)) As objTurma
            Dim T As New Turmas()
            Dim TurmasObj As New List(Of objTurma)

            T.GetTurmas_Recorrente(TurmasObj, AnoLetivo, externalId, DictProfessores)

            Return TurmasObj.FirstOrDefault()
        End Function

    End Class

    Public Class UserNameManager

        Private _dados As New Dictionary(Of Integer, String)

        ''' <summary>
        ''' False both when no map was built (LDAP not in use or no keys given) and when the query
        ''' returned no rows.
        ''' </summary>
        Public ReadOnly Property TemDados As Boolean
            Get
                Return _dados IsNot Nothing AndAlso _dados.Any()
            End Get
        End Property

        Public Sub New(dados As Dictionary(Of Integer, String))
            _dados = dados
        End Sub

        ''' <summary>
        ''' Key 0 always gives an empty login, so a row whose key column was missing, and thus
        ''' stored under 0 by From, is never returned.
        ''' </summary>
        Public Function TryGetLogin(id As Integer) As String

            If id = 0 Then
                Return ""
            End If

            If _dados Is Nothing Then
                Return ""
            End If

            Return _dados.Try(id, "")

        End Function

        ''' <summary>
        ''' Reads logins through the link table in the database named by
        ''' SubsonicProviderHelpers.Ident; the keys are inserted into the IN list as comma-separated
        ''' text.
        ''' </summary>
        Public Shared Function FromDocentes(idsProfessor As List(Of Integer)) As UserNameManager
            If Not UsaLdap() Then Return New UserNameManager(Nothing)

            If idsProfessor Is Nothing OrElse Not idsProfessor.Any() Then Return New UserNameManager(Nothing)

            Dim sqlQuery = "Select FK_Professor, [Login] FROM Utilizador JOIN {0}.dbo.D_LigacaoUtilizadorProfessor on FK_Utilizador = PK_Utilizador WHERE FK_Professor IN ({1});"
            sqlQuery = String.Format(sqlQuery, SubsonicProviderHelpers.Ident, idsProfessor.ToCsv())

            Dim dt = SQL.Q(BdItem.Sige, sqlQuery, SQL.EmptyParam)

            Return [From](dt, "FK_Professor")
        End Function

        Public Shared Function FromUtilizadores(idsUtilizadores As List(Of Integer)) As UserNameManager
            If Not UsaLdap() Then Return New UserNameManager(Nothing)

            If idsUtilizadores Is Nothing OrElse Not idsUtilizadores.Any() Then Return New UserNameManager(Nothing)

            Dim sqlQuery = String.Format("Select PK_Utilizador, [Login] FROM Utilizador WHERE PK_Utilizador IN ({0});", idsUtilizadores.ToCsv())

            Dim dt = SQL.Q(BdItem.Sige, sqlQuery, SQL.EmptyParam)

            Return [From](dt, "PK_Utilizador")
        End Function

        Public Shared Function FromAlunos(idsAlunos As List(Of Integer)) As UserNameManager
            If Not UsaLdap() Then Return New UserNameManager(Nothing)

            If idsAlunos Is Nothing OrElse Not idsAlunos.Any() Then Return New UserNameManager(Nothing)

            Dim sqlQuery = String.Format("Select Fk_Aluno, [Login] FROM LoginDoAluno WHERE Fk_Aluno IN ({0});", idsAlunos.ToCsv())

            ' Student logins live in the SIGE3_Config database, unlike the other two queries,
            ' which run against Sige.
            Dim dt = SQL.Q(BdItem.SIGE3_Config, sqlQuery, SQL.EmptyParam)

            Return [From](dt, "Fk_Aluno")
        End Function

        ''' <summary>
        ''' Keeps the first login seen for each key and ignores later duplicates; a missing key
        ''' column becomes key 0.
        ''' </summary>
        Private Shared Function [From](dt As DataTable, columnName As String) As UserNameManager
            Dim dados As New Dictionary(Of Integer, String)

            For Each dr As DataRow In dt.Rows
                Dim idUtilizador = dr.Try(columnName, 0)

                If dados.ContainsKey(idUtilizador) Then
                Else
                    dados(idUtilizador) = dr.Try("Login")
                End If
            Next

            Return New UserNameManager(dados)
        End Function

        ''' <summary>
        ''' AuthHub takes priority; otherwise only a membership provider named exactly
        ''' "LdapMembershipProvider" counts.
        ''' </summary>
        Private Shared Function UsaLdap() As Boolean
            If MilaLia.Utilizadores.AuthHub.AuthHubClient.IsConfigured() Then Return True

            Return System.Web.Security.Membership.Provider.Name = "LdapMembershipProvider"
        End Function

    End Class

    Public Class Escaloes
        Public Sub New()
            'VAZIO
        End Sub

        ''' <summary>
        ''' Pairs each escalão name used in enrolments for the year with its SIGE key from the
        ''' equivalence table. An exception midway leaves Response False while the names already
        ''' added are still returned.
        ''' </summary>
        Public Function GetEscaloes(Anoletivo As Integer) As responseEscaloes
            Dim ListaEscaloes As New List(Of objEscalao)
            Dim Response As Boolean = False
            Dim Message As String = ""

            Try
                Dim SIGEserv As New Sige3_36Service()
                Dim EscalaoSige3 = SIGEserv.DaEquivalenciaEscaloesSIGE3(1, Anoletivo)

                For Each Escalao In (New Sige3_36Service()).GetEscaloesMatriculas(Anoletivo, True)
                    ' An escalão with no equivalence entry keeps key 0 rather than being dropped.
                    Dim IDEscalao = GetFkEscalaoSige(Escalao, EscalaoSige3)
                    ListaEscaloes.Add(New objEscalao(Escalao, IDEscalao))
                Next

                Response = True
            Catch ex As Exception
                Response = False
                Message = ex.ToString()
            End Try

            Return New responseEscaloes(Response, Message, ListaEscaloes)

        End Function

        ' Recebe Como Parametros Um Escalão e uma Lista de Conversões de Escalões Inovar/SIGE3.
        ' Verifica Nas Conversões Se Existe Algum Escalões Inovar Igual Ao Portado E Devolve O ID 
        ' do Escalão Agrupado Correspondente

        Private Function GetFkEscalaoSige(Escalao As String, EquivEscaloesSIGE3 As DTOConfigEscalaoSIGE3) As Integer
            ' The first equivalence entry with a matching name wins; a negative SIGE key is
            ' reported as 0, the same value used for no match.
            Dim idEscalao As Integer = 0
            If EquivEscaloesSIGE3 IsNot Nothing Then
                For Each equivEsc In EquivEscaloesSIGE3.Lista_Escaloes
                    If equivEsc.Nome_EscalaoInovar = Escalao Then
                        Return If(equivEsc.PK_EscalaoSIGE < 0, 0, equivEsc.PK_EscalaoSIGE)
                    End If
                Next
            Else
                Return 0
            End If

            Return 0

        End Function

    End Class

    Public Class objEscalao
        Public Property Nome As String
        Public Property IdEscalaoSIGE As Integer
        Public Sub New(Nome As String, idEscalaoSige As Integer)
            Me.IdEscalaoSIGE = idEscalaoSige
            Me.Nome = Nome
        End Sub
    End Class

    Public Class responseEscaloes
        Public Property Response As Boolean
        Public Property Message As String
        Public Property Escalao As List(Of objEscalao)
        Public Sub New(Response As Boolean, Message As String, Escalao As List(Of objEscalao))
            Me.Response = Response
            Me.Message = Message
            Me.Escalao = Escalao
        End Sub
    End Class

End Namespace
