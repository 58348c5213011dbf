' Keeps each class's extra settings as one JSON dictionary in the Turma row's DadosExtra column,
' where each entry maps a section key to that section's own JSON. GetKey names the entry for each
' settings type, so every read through Get and every write back into the dictionary depends on it.
' Clone first runs DeepClone, which copies the source class's dictionary to the target, saves it,
' and may rewrite some sections when the school year or the class's year level changes. Clone then
' reads the saved target back and resets its typology flags and all period dates, lock flags and
' publish flags. GaranteEstruturaDeAvaliacaoSemestre points the semester section at the new year's
' organisation, first copying the previous year's organisations when the new year has none.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports TalroZo.DadosExtraTurmaService
Imports TalroZo.GLOBAL_
Imports TalroZo.PeriodosConfiguraveis
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports System.Collections.Generic
Imports System.Linq
Imports ServiceStack.Text
Imports ServiceStack

Public Class DadosExtraTurmaService

    Inherits IDadosExtraTurmaService

#Region " METHODS "

    Public Overrides ReadOnly Property AppItem As MilaLia.Core.Shared.AppItem
        Get
            Return MilaLia.Core.Shared.AppItem.ASSIDUIDADE
        End Get
    End Property
    ''' <summary>
    ''' DeepClone must run and save first, because GetFromBD reads the target row back from the
    ''' database. If the target class does not exist, SaveToBD at the end also writes nothing.
    ''' </summary>
    Public Overrides Sub Clone(ByVal fromTurmaId As Integer, ByVal toTurmaId As Integer, ByVal user As String, ByVal ip As String)

        DeepClone(fromTurmaId, toTurmaId, user, ip)

        'toTurmaId
        Dim dadosExtraDic = GetFromBD(toTurmaId)
        Dim confs = Me.Get(Of DataStructRegular.ConfigTipologiaTurma)(dadosExtraDic)
        Dim confa = Me.Get(Of DataStructRegular.ConfigTurmaAvaliacao)(dadosExtraDic)
        confs.TurmaPIEF = False
        confs.TurmaFinanciada = False
        ' Every period start, end and interim date is reset to 1 January 1900, the same date
        ' GaranteEstruturaDeAvaliacaoSemestre puts on interim periods.
        confa.Inicio1P = New DateTime(1900, 01, 01)
        confa.Inicio2P = New DateTime(1900, 01, 01)
        confa.Inicio3P = New DateTime(1900, 01, 01)
        confa.Fim1P = New DateTime(1900, 01, 01)
        confa.Fim2P = New DateTime(1900, 01, 01)
        confa.Fim3P = New DateTime(1900, 01, 01)
        confa.Intercalar1P = New DateTime(1900, 01, 01)
        confa.Intercalar2P = New DateTime(1900, 01, 01)
        confa.Intercalar3P = New DateTime(1900, 01, 01)
        confa.Bloquear1P = False
        confa.Bloquear2P = False
        confa.Bloquear3P = False
        confa.Publicar1P = False
        confa.Publicar2P = False
        confa.Publicar3P = False

        'Limpar publicação das sínteses quantitativas
        confa.Publicar1PIntercalar = False
        confa.Publicar2PIntercalar = False
        confa.Publicar3PIntercalar = False

        confa.PublicarSinteses1P = False
        confa.PublicarSinteses2P = False
        confa.PublicarSinteses3P = False
        confa.PublicarSintesesIntercalares1P = False
        confa.PublicarSintesesIntercalares2P = False
        confa.PublicarSintesesIntercalares3P = False

        ' The two edited sections are written back under their GetKey names. Every other section
        ' stays exactly as DeepClone saved it.
        dadosExtraDic.Item(GetKey(confs.GetType)) = confs.ToJson
        dadosExtraDic.Item(GetKey(confa.GetType)) = confa.ToJson

        SaveToBD(toTurmaId, dadosExtraDic, user, ip)

    End Sub

    ''' <summary>
    ''' Clone a turma transferindo também as estruturas de configuração de avaliação do ano letivo passado
    ''' </summary>
    Public Overrides Sub DeepClone(ByVal fromTurmaId As Integer, ByVal toTurmaId As Integer, ByVal user As String, ByVal ip As String)

        Dim fromTurma As New Turma(fromTurmaId)
        Dim toTurma As New Turma(toTurmaId)

        ' If either class is not found, nothing is copied or saved.
        If fromTurma.IsNew OrElse toTurma.IsNew Then
            Return
        End If

        ' The whole raw JSON is copied first, so any section that is not rewritten below passes to
        ' the target unchanged.
        toTurma.DadosExtra = fromTurma.DadosExtra

        Dim dadosExtraDic = GetFromDadosExtra(toTurma.DadosExtra)

        'Anos letivos diferentes (passagem de ano letivo)
        If fromTurma.AnoLectivo <> toTurma.AnoLectivo Then

            'Caracterização da turma
            Dim turmaCaract = Me.Get(Of DataStructRegular.ConfigTurmaCaracterizacao)(dadosExtraDic)
            ' In a new school year the characterization section is always pointed at this fixed
            ' questionnaire identifier.
            turmaCaract.Questionario = "994DE5B7-023B-4505-A3C0-F2693879F9C9"
            dadosExtraDic.Item(GetKey(turmaCaract.GetType)) = turmaCaract.ToJson

            ' The semester structure is moved onto the organisation and periods of the target
            ' class's school year.
            Dim nConfigSemestres = Me.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(dadosExtraDic)
            If nConfigSemestres IsNot Nothing Then
                nConfigSemestres = GaranteEstruturaDeAvaliacaoSemestre(nConfigSemestres, toTurma.AnoLectivo)
            End If

            dadosExtraDic.Item(GetKey(nConfigSemestres.GetType)) = nConfigSemestres.ToJson

            'Devem ser limpas as áreas de projeto, atividades e dto
            Dim tpl = Me.Get(Of DataStructRegular.ConfigTurmaPlano)(dadosExtraDic)
            ' tpl is only used to get the section key. The stored plan is replaced with a new,
            ' empty ConfigTurmaPlano.
            Dim cfgPlan As New DataStructRegular.ConfigTurmaPlano
            dadosExtraDic.Item(GetKey(tpl.GetType)) = cfgPlan.ToJson

        End If

        '09/09/2021
        Dim turmaServiceNovoLayout As New EnsinoBasico.TurmaServiceNovoLayout
        Dim fromNivelEB = turmaServiceNovoLayout.VerificaNivelPeloAno(fromTurma.Fk_Ano)
        Dim toNivelEB = turmaServiceNovoLayout.VerificaNivelPeloAno(toTurma.Fk_Ano)

        ' The target counts as CEF or vocational if either level check is true. The source check
        ' below works the same way.
        Dim toEH_EA_Vocacional = toNivelEB.Try(EnsinoBasico.NivelEnsino.CEF, False) OrElse
                                 toNivelEB.Try(EnsinoBasico.NivelEnsino.Vocacional, False)

        Dim fromEH_EA_Vocacional = fromNivelEB.Try(EnsinoBasico.NivelEnsino.CEF, False) OrElse
                                   fromNivelEB.Try(EnsinoBasico.NivelEnsino.Vocacional, False)

        Dim currentConTurSum = Me.Get(Of DataStructRegular.ConfigTurmaSumario)(dadosExtraDic)
        ' If the year level changes and the target is CEF or vocational from 2019 on, summaries
        ' without numbering are turned off. If only the source was CEF or vocational, per-course
        ' CEF absence counting is turned off. For example, a regular class moving to CEF in 2020
        ' gets PermitirSumariosSemNumeracao = False. In this branch the summary section is
        ' rewritten even when no flag changed.
        If fromTurma.Fk_Ano <> toTurma.Fk_Ano Then
            If toEH_EA_Vocacional Then
                If toTurma.AnoLectivo >= 2019 Then
                    currentConTurSum.PermitirSumariosSemNumeracao = False
                End If
            ElseIf fromEH_EA_Vocacional Then
                currentConTurSum.CalcularFaltasCEFPorCurso = False
            End If
            dadosExtraDic.Item(GetKey(currentConTurSum.GetType)) = currentConTurSum.ToJson
        Else
            ' If the year level stays the same, only the 2019 rule for CEF or vocational targets
            ' applies.
            If (toTurma.AnoLectivo >= 2019 AndAlso toEH_EA_Vocacional) Then
                currentConTurSum.PermitirSumariosSemNumeracao = False
                dadosExtraDic.Item(GetKey(currentConTurSum.GetType)) = currentConTurSum.ToJson
            End If
        End If

        ' The whole dictionary is serialized back into the row, then saved with the user and IP.
        toTurma.DadosExtra = dadosExtraDic.ToJson

        toTurma.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

    ''' <summary>
    ''' Returns the semester settings tied to the organisation of anoLetivo that has the same Tipo
    ''' as the current one, with its periods rebuilt in order.
    ''' </summary>
    Private Function GaranteEstruturaDeAvaliacaoSemestre(ByVal cts As DataStructRegular.ConfigTurmaAvaliacaoSemestres, ByVal anoLetivo As Integer) As DataStructRegular.ConfigTurmaAvaliacaoSemestres

        ' Settings whose organisation is not valid are returned unchanged.
        If Not cts.IsOrganizacaoValida() Then Return cts

        '1º Garanto que existe uma organização deste tipo registada para este ano letivo
        Dim list_orgs = DataAcessFactorys.OrganizacaoFactory.GetByAnoLetivo(anoLetivo)
        Dim org As Organizacao = DataAcessFactorys.OrganizacaoFactory.GetById(cts.IdOrganizacao)

        ' When the year has no organisations, each of the previous year's organisations is copied.
        ' Setting Id to 0 makes each save create a new record, and the returned Id is used for the
        ' children.
        If Not list_orgs.Any Then
            'Organização não existente. Deve ser criado uma copia da organização e respectivos períodos letivos registados.
            'Deste modo o IDA pode indicar "retrocessos" de data, como por exemplo, inicio da avaliação sumativa para um ciclo no 3ºP dar-se antes do fim de avaliação continua do 3ºP

            For Each o In MilaLia.Core.Extensions.Objects.DeepClone(PeriodosLetivosConfiguraveisService.GetByAnoLetivoToRecover(anoLetivo - 1))
                o.Id = 0
                o.AnoLetivo = anoLetivo
                o.Id = PeriodosLetivosConfiguraveisService.SaveOrganizacao(o).Id

                For Each per In o.Periodos.Where(Function(x) Not x.Intercalar)
                    Dim idPeriodoBase As Integer = per.Id
                    ' The interim children are found by the old base period id, so they must be
                    ' captured before per.Id is reset.
                    Dim collIntercalar = MilaLia.Core.Extensions.Objects.DeepClone(o.Periodos.Where(Function(xL) xL.Intercalar And xL.IdOrganizacaoPeriodoBase = idPeriodoBase))
                    per.Id = 0
                    per.IdOrganizacao = o.Id

                    ' Dates move forward one calendar year. For example, 2022-09-15 to 2022-12-16
                    ' becomes 2023-09-15 to 2023-12-16.
                    per.Inicio = per.Inicio.AddYears(1)
                    per.Fim = per.Fim.AddYears(1)

                    per.Id = PeriodosLetivosConfiguraveisService.SavePeriodo(per).Id

                    For Each peri In collIntercalar
                        peri.Id = 0
                        ' Each interim copy is attached to the new id of its base period and to
                        ' the new organisation.
                        peri.IdOrganizacaoPeriodoBase = per.Id
                        peri.IdOrganizacao = o.Id

                        peri.Inicio = peri.Inicio.AddYears(1)
                        peri.Fim = peri.Fim.AddYears(1)

                        PeriodosLetivosConfiguraveisService.SavePeriodo(peri)
                    Next
                Next
            Next
            ' The list is read again so the copies just saved can be matched below.
            list_orgs = DataAcessFactorys.OrganizacaoFactory.GetByAnoLetivo(anoLetivo)
        End If

        ' The target organisation is matched to the source organisation by Tipo. When the target
        ' year has none of that Tipo, the class is left with no organisation and no periods.
        Dim o1 = list_orgs.FirstOrDefault(Function(x) x.Tipo = org.Tipo)
        ' Only UsaProposta is carried into the empty settings.
        If o1 Is Nothing Then Return New DataStructRegular.ConfigTurmaAvaliacaoSemestres With {.UsaProposta = cts.UsaProposta}
        Dim periodos = DataAcessFactorys.OrganizacaoFactory.GetPeriodoByIdOrganizacao(o1.Id)

        cts.IdOrganizacao = o1.Id

        Dim newOrder As New List(Of OrganizacaoPeriodo)

        ' Base periods are sorted by start date, and each is followed by its own interim periods
        ' with their dates cleared. This gives an order such as 1P, its interim periods, 2P, and
        ' so on.
        For Each mp In periodos.FindAll(Function(x) Not x.Intercalar).OrderBy(Function(x) x.Inicio)
            'Refactory 5166
            'Parametrização de período de reflexão
            Dim middlePeriod = mp
            newOrder.Add(middlePeriod)
            For Each subPeriodo In periodos.FindAll(Function(c) c.Intercalar AndAlso c.IdOrganizacaoPeriodoBase = middlePeriod.Id)
                subPeriodo.Inicio = New DateTime(1900, 1, 1)
                subPeriodo.Fim = New DateTime(1900, 1, 1)
                newOrder.Add(subPeriodo)
            Next

        Next

        cts.Periodos = newOrder
        ' Extra per-period settings are cleared, because they belonged to the old periods.
        cts.ConfigExtra = New List(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)

        Return cts

    End Function

    Public Overrides Function GetDadosExtraRaw(ByVal idTurma As Integer) As String

        ' An id of 0 returns an empty string without running a query.
        If idTurma = 0 Then
            Return ""
        End If

        Return DB.Select(Turma.Columns.DadosExtra).From(Turma.Schema).Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).ExecuteScalar(Of String)

    End Function

    ''' <summary>
    ''' Returns raw DadosExtra by class id. Ids with no row are left out of the result.
    ''' </summary>
    Public Overrides Function GetDadosExtraRaw(ByVal idsTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)

        Dim dic As New Dictionary(Of Integer, String)

        If Not idsTurmas.HasItems Then
            Return dic
        End If

        Dim utilService = New UtilService
        ' Duplicate ids are removed, and the IN query runs in pages of at most 2000 ids.
        For Each page In utilService.GetSplittedList(idsTurmas.Distinct.ToList, 2000)
            Dim dt = DB.Select(Turma.Columns.Pk_Turma, Turma.Columns.DadosExtra).From(Turma.Schema).Where(Turma.Columns.Pk_Turma).In(page).ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                ' Try falls back to 0 for the id and an empty string for the JSON.
                dic(dr.Try(Turma.Columns.Pk_Turma, 0)) = dr.Try(Turma.Columns.DadosExtra, "")
            Next
        Next

        Return dic

    End Function

    ''' <summary>
    ''' The map is rebuilt on every call. A type that is not listed gets an empty key.
    ''' ConfigTipologiaTurma is stored under the TURMA_PIEF key.
    ''' </summary>
    Protected Overrides Function GetKey(ByVal t As System.Type) As String
        Dim dic As New Dictionary(Of Type, String)

        dic.Item(GetType(DataStructRegular.ConfigTurmaImpressao)) = IDadosExtraTurmaService.Key.IMPRESSAO.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaCaracterizacao)) = IDadosExtraTurmaService.Key.CARACTERIZACAO.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaComportamento)) = IDadosExtraTurmaService.Key.COMPORTAMENTO.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaEstatistica)) = IDadosExtraTurmaService.Key.ESTATISTICA.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTipologiaTurma)) = IDadosExtraTurmaService.Key.TURMA_PIEF.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaAvaliacao)) = IDadosExtraTurmaService.Key.AVALIACOES.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaAvaliacaoSemestres)) = IDadosExtraTurmaService.Key.SEMESTRES.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaAluno)) = IDadosExtraTurmaService.Key.ALUNOS.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaSMS)) = IDadosExtraTurmaService.Key.SMS.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaSumario)) = IDadosExtraTurmaService.Key.SUMARIOS.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaPrevistas)) = IDadosExtraTurmaService.Key.PREVISTAS.GetDescription
        dic.Item(GetType(DataStructRegular.ConfigTurmaPlano)) = IDadosExtraTurmaService.Key.PLANO_TURMA.GetDescription

        Return dic.Try(t, "")
    End Function

    ''' <summary>
    ''' The whole DadosExtra column is replaced by the given dictionary. A class id that does not
    ''' exist is silently ignored.
    ''' </summary>
    Protected Overrides Sub SaveToBD(ByVal idTurma As Integer, ByVal dic As Dictionary(Of String, String), ByVal user As String, ByVal ip As String)

        Dim turma = New Turma(idTurma)

        If turma.IsNew Then
            Return
        End If

        turma.DadosExtra = dic.ToJson
        turma.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

#End Region

End Class
