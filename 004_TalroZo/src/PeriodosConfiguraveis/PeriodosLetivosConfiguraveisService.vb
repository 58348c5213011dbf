' Reads and writes the organizations of a school year and their periods through
' OrganizacaoFactory. Periods are either base periods or intercalares, and each intercalar points
' to its base through IdOrganizacaoPeriodoBase. The read paths load the organizations, fetch all
' their periods in one query and attach them to each organization sorted by date;
' AddPeriodosToOrganizacao instead places each base period directly before its own intercalares.
' The save paths keep a base period's intercalares matched to it in count and end date. The turma
' functions parse each turma's DadosExtra into a period config, find the turmas that use an
' organization, and bring their configs into line with it.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace PeriodosConfiguraveis
Public Class PeriodosLetivosConfiguraveisService

    ''' <summary>
    ''' Holds a turma's id, the application tag of the query row it came from, and the config parsed
    ''' from its DadosExtra; UpdateConfigTurmas groups these by Aplicacao.
    ''' </summary>
    Private Class TurmaComDadosExtra
        Public Property IdTurma As Integer
        Public Property Aplicacao As AppItem
        Public Property Config As DataStructRegular.ConfigTurmaAvaliacaoSemestres
    End Class

    ''' <summary>
    ''' Returns every organization of the year, not only the available ones, with periods fetched
    ''' using True as the second GetPeriodos argument; RecuperaMomentos uses it both to test whether
    ''' a year already has organizations and to read the previous year's.
    ''' </summary>
    Public Shared Function GetByAnoLetivoToRecover(anoLetivo As Integer) As List(Of IdentOrmModel.Organizacao)
        Dim organizacoes = DataAcessFactorys.OrganizacaoFactory.GetByAnoLetivo(anoLetivo)
        ' An empty year returns before the periods query, so GetPeriodos is never called with an
        ' empty id list.
        If Not organizacoes.Any Then
            Return New List(Of IdentOrmModel.Organizacao)
        End If

        Dim organizacaosIds = organizacoes.Select(Function(x) x.Id).ToList
        ' A single query covers the periods of all organizations; the loop below splits them per
        ' organization in memory.
        Dim periodos = DataAcessFactorys.OrganizacaoFactory.GetPeriodos(organizacaosIds, True)

        For Each org In organizacoes
            Dim idOrg = org.Id
            Dim designacao = org.Designacao
            ' Sorted by Inicio only, so periods with the same start keep the order the query
            ' returned them in.
            org.Periodos = periodos.FindAll(Function(x) x.IdOrganizacao = idOrg).OrderBy(Function(x) x.Inicio).ToList
        Next

        Return organizacoes
    End Function

    ''' <summary>
    ''' Joins the DesignacaoCurta of every period marked Ativo, across all of the year's
    ''' organizations, with " - "; for example, two active periods "A" and "B" give "A - B".
    ''' </summary>
    Public Shared Function GetMomentosAtivosTexto(anoLetivo As Integer) As String
        'descobrir organizacao ativa
        Dim organizacoes = PeriodosLetivosConfiguraveisService.GetByAnoLetivo(anoLetivo)
        Return String.Join(" - ", organizacoes.SelectMany(Function(x) x.Periodos).Where(Function(x) x.Ativo).Select(Function(x) x.DesignacaoCurta))
    End Function

    ''' <summary>
    ''' Unlike GetByAnoLetivoToRecover, this passes False to GetPeriodos, and only organizations
    ''' with Disponivel get Periodos; each of those periods is also labelled with the organization's
    ''' Designacao and its intercalar count.
    ''' </summary>
    Public Shared Function GetByAnoLetivo(anoLetivo As Integer) As List(Of IdentOrmModel.Organizacao)
        Dim organizacoes = DataAcessFactorys.OrganizacaoFactory.GetByAnoLetivo(anoLetivo)
        If Not organizacoes.Any Then
            Return New List(Of IdentOrmModel.Organizacao)
        End If

        Dim organizacaosIds = organizacoes.Select(Function(x) x.Id).ToList
        Dim periodos = DataAcessFactorys.OrganizacaoFactory.GetPeriodos(organizacaosIds, False)

        For Each org As IdentOrmModel.Organizacao In organizacoes.Where(Function(x) x.Disponivel)
            Dim idOrg = org.Id
            Dim designacao = org.Designacao
            org.Periodos = periodos.FindAll(Function(x) x.IdOrganizacao = idOrg).OrderBy(Function(x) x.Inicio).ToList()

            org.Periodos.ForEach(Sub(x)
                                     x.Organizacao = designacao
                                     ' Runs one GetPeriodosIntercalares query per period, so the
                                     ' cost grows with the number of periods.
                                     x.NumIntercalares = DataAcessFactorys.OrganizacaoFactory.GetPeriodosIntercalares(x.Id).Count
                                 End Sub)
        Next

        Return organizacoes
    End Function

    ''' <summary>
    ''' Each available organization goes through AddPeriodosToOrganizacao, which costs one periods
    ''' query per organization plus one intercalar query per base period.
    ''' </summary>
    Public Shared Function GetDisponiveisByAnoLetivo(anoLetivo As Integer, Optional comIntercalares As Boolean = False) As List(Of IdentOrmModel.Organizacao)
        Dim listToReturn As New List(Of IdentOrmModel.Organizacao)
        Dim listOrganizacoes As List(Of IdentOrmModel.Organizacao) = GalmelioDal.DataAcessFactorys.OrganizacaoFactory.GetDisponiveisByAnoLetivo(anoLetivo)
        For Each o As IdentOrmModel.Organizacao In listOrganizacoes
            listToReturn.Add(AddPeriodosToOrganizacao(o, comIntercalares))
        Next
        Return listToReturn
    End Function

    ''' <summary>
    ''' A missing id yields a new Organizacao instead of Nothing, and no periods are attached to it.
    ''' </summary>
    Public Shared Function GetById(id As Integer, Optional comIntercalares As Boolean = False) As IdentOrmModel.Organizacao
        Dim o As GalmelioDal.IdentOrmModel.Organizacao = GalmelioDal.DataAcessFactorys.OrganizacaoFactory.GetById(id)

        If o Is Nothing Then
            Return New GalmelioDal.IdentOrmModel.Organizacao()
        End If

        Return AddPeriodosToOrganizacao(o, comIntercalares)
    End Function

    ''' <summary>
    ''' Rebuilds o.Periodos so that each non-intercalar period, ordered by Inicio and then Id, is
    ''' followed directly by its intercalares ordered by Id. For example, base A with intercalares 9
    ''' and 7, then base B, gives A, 7, 9, B.
    ''' </summary>
    Private Shared Function AddPeriodosToOrganizacao(o As GalmelioDal.IdentOrmModel.Organizacao, Optional comIntercalares As Boolean = False) As GalmelioDal.IdentOrmModel.Organizacao
        Dim listPeriodos As List(Of IdentOrmModel.OrganizacaoPeriodo) = GalmelioDal.DataAcessFactorys.OrganizacaoFactory.GetPeriodos(
            New List(Of Integer) From {o.Id},
            comIntercalares)

        o.Periodos = New List(Of IdentOrmModel.OrganizacaoPeriodo)

        ' Intercalares enter the list only through their base period, so one whose
        ' IdOrganizacaoPeriodoBase matches no listed base is left out.
        For Each p In listPeriodos.FindAll(Function(x) Not x.Intercalar).OrderBy(Function(x) x.Inicio).ThenBy(Function(x) x.Id)
            Dim idPeriodoBase = p.Id
            p.Organizacao = o.Designacao
            p.NumIntercalares = DataAcessFactorys.OrganizacaoFactory.GetPeriodosIntercalares(idPeriodoBase).Count
            o.Periodos.Add(p)
            ' cont restarts at 1 for each base period. For a base named "X", the second intercalar
            ' gets "X (2ª I)" and "2.º intercalar do x".
            Dim cont = 1
            For Each intercalar In listPeriodos.FindAll(Function(x) x.IdOrganizacaoPeriodoBase = idPeriodoBase).OrderBy(Function(x) x.Id)
                ' Both dates of each intercalar are overwritten with the same fixed value in the
                ' returned objects, so callers should not read their range from here.
                intercalar.Inicio = New DateTime(1900, 1, 1)
                intercalar.Fim = New DateTime(1900, 1, 1)
                intercalar.DesignacaoExtensaIntercalarCurta = p.Designacao + " (" + cont.ToString() + "ª I)"
                intercalar.DesignacaoExtensaIntercalar = cont.ToString() + ".º intercalar do " + p.Designacao.ToLower()
                o.Periodos.Add(intercalar)
                cont += 1
            Next
        Next

        Return o
    End Function

    ''' <summary>
    ''' Returns the same instance it was given; RecuperaMomentos takes the Id of the returned object
    ''' as the new organization's key.
    ''' </summary>
    Public Shared Function SaveOrganizacao(o As GalmelioDal.IdentOrmModel.Organizacao) As GalmelioDal.IdentOrmModel.Organizacao
        GalmelioDal.DataAcessFactorys.OrganizacaoFactory.Save(o)
        Return o
    End Function

    ''' <summary>
    ''' Periods are removed by the organization's id before the organization itself is deleted.
    ''' </summary>
    Public Shared Sub DeleteOrganizacao(o As GalmelioDal.IdentOrmModel.Organizacao)
        GalmelioDal.DataAcessFactorys.OrganizacaoFactory.DeletePeriodo(o.Id)
        GalmelioDal.DataAcessFactorys.OrganizacaoFactory.Delete(o)
    End Sub

    Public Shared Function SavePeriodo(p As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo) As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo
        GalmelioDal.DataAcessFactorys.OrganizacaoFactory.SavePeriodo(p)
        Return p
    End Function

    ''' <summary>
    ''' Saves the base period, then matches its intercalares to numIntercalares: existing ones take
    ''' the base's Fim, missing ones are created, and any beyond the requested count are deleted.
    ''' </summary>
    Public Shared Function SavePeriodo(p As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo, numIntercalares As Integer) As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo
        'guardar periodo atual
        GalmelioDal.DataAcessFactorys.OrganizacaoFactory.SavePeriodo(p)

        'aqui edita intercalares
        Dim listIntercalares As List(Of GalmelioDal.IdentOrmModel.OrganizacaoPeriodo) = GalmelioDal.DataAcessFactorys.OrganizacaoFactory.GetPeriodosIntercalares(p.Id)
        ' Only Fim is copied from the base; each existing intercalar keeps its own Inicio.
        For Each inter As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo In listIntercalares
            inter.Fim = p.Fim
            SavePeriodo(inter)
        Next

        'aqui cria novos intercalares
        If listIntercalares.Count < numIntercalares Then
            'mais intercalares do que os que ja existem -> cria mais intercalares
            For i = listIntercalares.Count To numIntercalares - 1
                ' Each new intercalar is a deep clone of the base with Id 0 and its base link set,
                ' so it takes the base's dates and designation but is inactive, has
                ' PeriodoClassico 0 and no interrupcoes. For example, with 1 existing and
                ' numIntercalares 3, i runs 1 to 2 and two are created.
                Dim interToSave As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo = p.DeepClone()
                interToSave.IdOrganizacaoPeriodoBase = p.Id
                interToSave.Id = 0
                interToSave.Intercalar = True
                interToSave.Ativo = False
                interToSave.PeriodoClassico = 0
                interToSave.Interrupcoes = New List(Of Date)
                SavePeriodo(interToSave)
            Next

        Else
            'o utilizador pode ter alterado este parametro, e ja nao quer o mesmo numero de inteercalares
            Dim listToKeep = (From inter In listIntercalares Order By inter.Inicio Take numIntercalares Select inter.Id)
            Dim listToDelete = (From inter In listIntercalares Select inter.Id).Except(listToKeep)

            For Each idToDelete In listToDelete
                Dim idtoDeleteFound = idToDelete
                ' The id comes from listIntercalares itself, so the lookup finds the matching
                ' object.
                DeletePeriodo(listIntercalares.FirstOrDefault(Function(x) x.Id = idtoDeleteFound))
            Next
        End If

        Return p
    End Function

    Public Shared Sub DeletePeriodo(p As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo)
        GalmelioDal.DataAcessFactorys.OrganizacaoFactory.DeletePeriodo(p)
    End Sub

    ''' <summary>
    ''' For each turma of the year whose config uses idOrg, copies PeriodoClassico and Interrupcoes
    ''' from the organization's base periods, and also the dates when atualizarDatas is set. It then
    ''' matches the config's intercalares to the organization's by Id and stores the config through
    ''' the service for the turma's application.
    ''' </summary>
    Public Shared Sub UpdateConfigTurmas(idOrg As Integer, atualizarDatas As Boolean, anoLetivo As Integer)
        Dim listTurmas As List(Of TurmaComDadosExtra) = GetTurmasComConfig(idOrg, anoLetivo)
        ' Loaded with comIntercalares True, so the list also holds intercalares, which the
        ' IdOrganizacaoPeriodoBase lookups below depend on.
        Dim listMomentosDaOrg = GetById(idOrg, True).Periodos ' qd se intercala, tambem se intercala no outro ensino

        For Each item In listTurmas.GroupBy(Function(x) x.Aplicacao)
            Dim dados = item.Key
            ' One service is created per application group and reused for every turma in that
            ' group.
            Dim dadosExtraService As IDadosExtraTurmaService = DadosExtraTurmaFactory.GetService(dados)
            For Each turmaComDadosExtra In item
                Dim idTurma As Integer = turmaComDadosExtra.IdTurma
                Dim config As DataStructRegular.ConfigTurmaAvaliacaoSemestres = turmaComDadosExtra.Config
                ' Additions and removals are collected here and applied only after the loop over
                ' config.Periodos ends, because that list is being enumerated.
                Dim listPeriodosToAdd As List(Of GalmelioDal.IdentOrmModel.OrganizacaoPeriodo) = New List(Of GalmelioDal.IdentOrmModel.OrganizacaoPeriodo)
                'procura id ha base, e atualiza tipo periodo, interrupcoes
                Dim listPeriodosToRemove As New List(Of GalmelioDal.IdentOrmModel.OrganizacaoPeriodo)
                For Each periodoDaTurma In config.Periodos.Where(Function(x) Not x.Intercalar)
                    Dim idBase = periodoDaTurma.Id
                    Dim periodoFromBase As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo = listMomentosDaOrg.FirstOrDefault(Function(x) x.Id = idBase)
                    ' A config base period that is no longer in the organization is left
                    ' unchanged, and its intercalares are not reconciled.
                    If periodoFromBase Is Nothing Then
                        Continue For
                    End If
                    periodoDaTurma.PeriodoClassico = periodoFromBase.PeriodoClassico
                    periodoDaTurma.Interrupcoes = periodoFromBase.Interrupcoes
                    If atualizarDatas Then
                        periodoDaTurma.Inicio = periodoFromBase.Inicio
                        periodoDaTurma.Fim = periodoFromBase.Fim
                    End If

                    'procura id e os intercalares, e atualiza interrupcoes
                    Dim listByIdPeriodo = config.Periodos.FindAll(Function(x) x.IdOrganizacaoPeriodoBase = idBase) ' tem os mesmos intercalares da turma que da organizacao
                    Dim listByIdOrgFromBase = listMomentosDaOrg.FindAll(Function(x) x.IdOrganizacaoPeriodoBase = idBase)

                    ' Caso existam mais turmas com intercalares do que na organização
                    For Each periodoFromTurma In listByIdPeriodo
                        Dim pbId = periodoFromTurma.Id
                        Dim periodoIntFromBase As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo = listByIdOrgFromBase.FirstOrDefault(Function(x) x.Id = pbId)
                        ' Caso estejamos a alterar para um numero menor de intercalares
                        ' eliminamos os intercalares que nao estao presentes na organizacao.
                        If periodoIntFromBase Is Nothing Then
                            ' An intercalar that the turma has and the organization lacks is
                            ' queued for removal by Id.
                            listPeriodosToRemove.Add(periodoFromTurma)
                        End If
                    Next
                    ' Caso existam menos turmas com intercalares do que na organização
                    For Each periodoIntFromBase In listByIdOrgFromBase
                        Dim periodoIntFromBaseId = periodoIntFromBase.Id
                        Dim periodosFromTurmaToAdd As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo = listByIdPeriodo.FirstOrDefault(Function(x) x.Id = periodoIntFromBaseId)
                        If periodosFromTurmaToAdd Is Nothing Then
                            ' An intercalar that the organization has and the turma lacks is added
                            ' as the organization's own object.
                            listPeriodosToAdd.Add(periodoIntFromBase)
                        End If
                    Next


                Next

                ' Iterates over a ToList snapshot so that Remove on config.Periodos is allowed
                ' inside the loop.
                For Each periodo In config.Periodos.ToList()
                    Dim idPeriodoToDelete = periodo.Id
                    If listPeriodosToRemove.Exists(Function(x) x.Id = idPeriodoToDelete) Then
                        config.Periodos.Remove(periodo)
                    End If
                Next

                config.Periodos.AddRange(listPeriodosToAdd)

                'remove dados extra -> apagar criando novo
                For Each periodo As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo In config.Periodos
                    ' Called for every period Id left in the config, including the intercalares
                    ' just added.
                    config.AddToConfigExtraIfNotExists(periodo.Id)
                Next

                ' The config is written under SubSistema.Any with the key
                ' "AnoLetivo»PeriodoConfig".
                dadosExtraService.Set(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma, config, SubSistema.Any, "AnoLetivo»PeriodoConfig")
            Next
        Next
    End Sub


    ''' <summary>
    ''' Returns at once if the year already has any organization, so repeated calls do not create
    ''' copies. Otherwise it recreates the previous year's organizations and periods one year later,
    ''' saving each parent before its children because they need its new Id.
    ''' </summary>
    Public Shared Sub RecuperaMomentos(anoLectivo As Integer)
        Dim organizacoes = GetByAnoLetivoToRecover(anoLectivo)
        If organizacoes.Any Then
            Return
        End If

        ' The loaded structure is cloned, and then Ids are set to 0 before each save, with the
        ' returned Id kept as the new key.
        Dim organizacoesAnoAnterior As List(Of IdentOrmModel.Organizacao) = GetByAnoLetivoToRecover(anoLectivo - 1).DeepClone()
        'Iterar pelas organizações do ano anterior
        'Criar organizações novas em tudo iguais com ano letivo +1
        'Iterar pelos periodos classicos da organização a criar
        'Criar os periodos classicos com data +1 e com o codigo da organização de cima
        'iterar pelos intercalares dos periodos base
        'Criar intercalares com data +1 e codigo do periodo classico criado aqui
        For Each org In organizacoesAnoAnterior
            'Organizacao
            org.Id = 0
            org.AnoLetivo = anoLectivo
            org.Id = SaveOrganizacao(org).Id
            For Each p In org.Periodos.Where(Function(x) Not x.Intercalar)
                'periodo classico
                Dim idPeriodoBase = p.Id
                ' The intercalares are captured while p.Id still holds the old base Id; after the
                ' reset below the match would find none.
                Dim intercalaresOriginais = org.Periodos.Where(Function(x) x.Intercalar And x.IdOrganizacaoPeriodoBase = idPeriodoBase).DeepClone()
                p.Id = 0
                p.IdOrganizacao = org.Id
                ' Dates move forward one year, and interrupcoes are cleared instead of being
                ' carried over.
                p.Inicio = p.Inicio.AddYears(1)
                p.Fim = p.Fim.AddYears(1)
                p.Interrupcoes = New List(Of Date)
                p.Id = SavePeriodo(p).Id

                'intercalares dos periodos classicos
                For Each inter In intercalaresOriginais
                    inter.Id = 0
                    ' Linked to the newly saved base period and organization, not the previous
                    ' year's ones.
                    inter.IdOrganizacaoPeriodoBase = p.Id
                    inter.IdOrganizacao = org.Id
                    inter.Inicio = inter.Inicio.AddYears(1)
                    inter.Fim = inter.Fim.AddYears(1)
                    inter.PeriodoClassico = 0
                    inter.Interrupcoes = New List(Of Date)
                    SavePeriodo(inter)
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Reads only the ensino básico turma table for the year and returns True at the first turma
    ''' whose parsed config has IdOrganizacao equal to idOrg; rows whose DadosExtra gives no config
    ''' are skipped.
    ''' </summary>
    Public Shared Function VerificaSeOrganizacaoEmUso(idOrg As Integer, anoLetivo As Integer) As Boolean
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.DadosExtra).
            From(DALENSINOBASICO.Tables.Turma).
            Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
            ExecuteDataSet().Tables(0)

        Dim dadosExtraService = New DadosExtraTurmaService()
        For Each line As DataRow In dt.Rows
            Dim dadosString As String = line.Try(DALENSINOBASICO.Turma.Columns.DadosExtra)
            Dim config As DataStructRegular.ConfigTurmaAvaliacaoSemestres = dadosExtraService.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(dadosString)
            If config Is Nothing Then
                Continue For
            End If

            If config.IdOrganizacao = idOrg Then
                Return True
            Else
                Continue For
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Returns the IdOrganizacao of each turma of the year, filtered by Fk_Ano when idAno is given,
    ''' whose config passes IsOrganizacaoValida. There is one entry per turma, so the same
    ''' organization can appear more than once.
    ''' </summary>
    Public Shared Function GetIdsOrganizacaoEmUsoNasTurmas(anoLetivo As Integer, idAno As Integer?) As List(Of Integer)
        Dim _sb = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.DadosExtra).
            From(DALENSINOBASICO.Tables.Turma).
            Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
        If idAno.HasValue Then
            ' The Fk_Ano condition is added to the query builder only when idAno has a value.
            _sb.And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(idAno.Value)
        End If
        Dim dt As DataTable = _sb.ExecuteDataSet().Tables(0)
        Dim dadosExtraService = New DadosExtraTurmaService()
        Dim listOrgs As List(Of Integer) = New List(Of Integer)
        For Each line As DataRow In dt.Rows
            Dim dadosString As String = line.Try(DALENSINOBASICO.Turma.Columns.DadosExtra)
            Dim config As DataStructRegular.ConfigTurmaAvaliacaoSemestres = dadosExtraService.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(dadosString)
            If config Is Nothing OrElse Not config.IsOrganizacaoValida Then
                Continue For
            End If
            listOrgs.Add(config.IdOrganizacao)
        Next

        Return listOrgs
    End Function

    ''' <summary>
    ''' Counts the professional turmas too, because it goes through GetTurmasComConfig.
    ''' </summary>
    Public Shared Function TemTurmasNaOrganizacao(idOrg As Integer, anoLetivo As Integer) As Boolean
        Return GetTurmasComConfig(idOrg, anoLetivo).Any()
    End Function

    ''' <summary>
    ''' Reads the year's turmas from the ensino básico table and, when TemProfissional(False) is
    ''' true, from the BriteRix table as well, tagging each source with a constant Aplicacao column.
    ''' It then keeps the rows whose parsed config has IdOrganizacao equal to idOrg.
    ''' </summary>
    Private Shared Function GetTurmasComConfig(idOrg As Integer, anoLetivo As Integer) As List(Of TurmaComDadosExtra)
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma,
                                                       DALENSINOBASICO.Turma.Columns.DadosExtra, "2 AS Aplicacao").
             From(DALENSINOBASICO.Tables.Turma).
             Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
             ExecuteDataSet().Tables(0)

        If SubSistema.TemProfissional(False) Then
            Dim dtProf = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma,
                                                       BriteRix.DAL.Turma.Columns.DadosExtra, "1 AS Aplicacao").
                                                   From(BriteRix.DAL.Tables.Turma).
                                                   Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                                                   ExecuteDataSet().Tables(0)
            ' Merge adds the professional rows to the same DataTable, so the loop below reads both
            ' sources through the DALENSINOBASICO column names.
            dt.Merge(dtProf)
        End If

        Dim listToReturn = New List(Of TurmaComDadosExtra)
        Dim dadosExtraService = New DadosExtraTurmaService()

        For Each line As DataRow In dt.Rows
            Dim dadosString As String = line.Try(DALENSINOBASICO.Turma.Columns.DadosExtra)
            Dim config As DataStructRegular.ConfigTurmaAvaliacaoSemestres = dadosExtraService.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(dadosString)
            If config Is Nothing Then
                Continue For
            End If

            If Not config.IdOrganizacao = idOrg Then
                Continue For
            End If

            ' A missing Pk_Turma gives 0, and a missing Aplicacao gives AppItem.i9eb.
            Dim turmaComDadosExtra As New TurmaComDadosExtra() With {
                .IdTurma = line.Try(DALENSINOBASICO.Turma.Columns.Pk_Turma, 0),
                .Aplicacao = line.Try(Of AppItem)("Aplicacao", AppItem.i9eb),
                .Config = config
            }
            listToReturn.Add(turmaComDadosExtra)
        Next

        Return listToReturn
    End Function
End Class
End Namespace
