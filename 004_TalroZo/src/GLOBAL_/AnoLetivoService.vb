Imports InovarDal.DataStructRegular
Imports MilaLia.Core.Shared

Namespace GLOBAL_
    ''' <summary>
    ''' The limits of the school year as a class sees them: its own term dates (kept in the class's extra data)
    ''' when set, otherwise those of the school year. Professional classes live in the professional data,
    ''' the others in the regular one.
    ''' </summary>
    Partial Public Class AnoLetivoService

        ''' <summary>
        ''' The first day a school year may hold: 1 September of its first year.
        ''' </summary>
        Public Shared Function DaDataMinima(anoLetivo As Integer) As Date
            Return New Date(anoLetivo, 9, 1)
        End Function

        ''' <summary>
        ''' The last day a school year may hold: 31 August of the next year.
        ''' </summary>
        Public Shared Function DaDataMaxima(anoLetivo As Integer) As Date
            Return New Date(anoLetivo + 1, 8, 31)
        End Function

        ''' <summary>
        ''' The class's school year, from its first-term start to its third-term end. A date the class has not set
        ''' (1 January 1900) is taken from the school year; an unknown class gives an empty result.
        ''' </summary>
        Public Shared Function GetDatasLimitesDaTurma(app As AppItem, idTurma As Integer) As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
            Dim anoLectivo As Integer
            Dim limitesAno As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
            If IsProfissional(app) Then
                Dim turma As New BriteRix.DAL.Turma(idTurma)
                If turma.IsNew Then Return New EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
                anoLectivo = turma.AnoLectivo
                limitesAno = Profissional.ProfissionalAnoLectivoService.GetDatasLimitesDoAnoLectivoInteiro(anoLectivo)
            Else
                Dim turma As New InovarDal.DALENSINOBASICO.Turma(idTurma)
                If turma.IsNew Then Return New EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
                anoLectivo = turma.AnoLectivo
                limitesAno = New EnsinoBasico.AnoLectivoService().DaDatasLimitesDoAnoLectivo(anoLectivo, 0)
            End If

            Dim conf = DadosExtra(app).Get(Of ConfigTurmaAvaliacao)(idTurma)
            Return New EnsinoBasico.AnoLectivoService.AnoLectivoComLimites(anoLectivo,
                                                                           If(conf.Inicio1P > ConfigTurmaAvaliacao.SemData, conf.Inicio1P, limitesAno.Inicio),
                                                                           If(conf.Fim3P > ConfigTurmaAvaliacao.SemData, conf.Fim3P, limitesAno.Termo))
        End Function

        ''' <summary>
        ''' Puts the given term dates in place of the ones found wrong (VerificaDatasDoAno) in each class of lTurmas;
        ''' the dates found right stay. One save per class.
        ''' </summary>
        Public Sub ReajustaDatasNasTurmas(inicio1P As Date, fim1P As Date, inicio2P As Date, fim2P As Date, inicio3P As Date, fim3P As Date,
                                          lTurmas As Dictionary(Of Integer, DALDTOs.DTOErrosDatasAnoLetivo), app As AppItem, user As String, ip As String)
            If lTurmas Is Nothing Then Return
            Dim service = DadosExtra(app)
            For Each kv In lTurmas
                Dim erros = kv.Value
                If erros Is Nothing OrElse Not erros.HasProblems() Then Continue For
                Dim conf = service.Get(Of ConfigTurmaAvaliacao)(kv.Key)
                If erros.Inicio1PErrada Then conf.Inicio1P = inicio1P
                If erros.Fim1PErrada Then conf.Fim1P = fim1P
                If erros.Inicio2PErrada Then conf.Inicio2P = inicio2P
                If erros.Fim2PErrada Then conf.Fim2P = fim2P
                If erros.Inicio3PErrada Then conf.Inicio3P = inicio3P
                If erros.Fim3PErrada Then conf.Fim3P = fim3P
                service.Set(Of ConfigTurmaAvaliacao)(kv.Key, conf, user, ip)
            Next
        End Sub

        ''' <summary>
        ''' The active school year of the teaching modality (the professional one also when the
        ''' application is a professional one); the school matters to the regular and professional years.
        ''' </summary>
        Public Shared Function GetAnoLectivoAtivo(idEscola As Integer, modalidade As ModalidadeDeEnsino, app As AppItem) As Integer
            If modalidade = ModalidadeDeEnsino.Profissional OrElse IsProfissional(app) Then Return Profissional.ProfissionalAnoLectivoService.GetAnoLectivoAtivo(idEscola)
            If modalidade = ModalidadeDeEnsino.Recorrente Then Return Recorrente.RecorrenteAnoLetivoService.GetDatasLimitesDoAnoLectivoAtivo().AnoLectivo
            Return New EnsinoBasico.AnoLectivoService().GetAnoLectivoActivo(idEscola)
        End Function

        ''' <summary>
        ''' The active school year of the teaching modality with its limits; for a class (idTurma other
        ''' than 0) the regular and professional limits are the class's own.
        ''' </summary>
        Public Shared Function GetDatasAnoLectivoAtivo(idTurma As Integer, modalidade As ModalidadeDeEnsino, app As AppItem) As EnsinoBasico.AnoLectivoService.AnoLectivoComLimites
            If modalidade = ModalidadeDeEnsino.Profissional OrElse IsProfissional(app) Then Return Profissional.ProfissionalAnoLectivoService.GetDatasLimitesDoAnoLectivoAtivo(idTurma)
            If modalidade = ModalidadeDeEnsino.Recorrente Then Return Recorrente.RecorrenteAnoLetivoService.GetDatasLimitesDoAnoLectivoAtivo()
            Return New EnsinoBasico.AnoLectivoService().GetDatasLimitesDoAnoLectivoAtivo(idTurma)
        End Function

        Private Shared Function IsProfissional(app As AppItem) As Boolean
            Return app = AppItem.E_PROFISSIONAL OrElse app = AppItem.Profissional
        End Function

        Private Shared Function DadosExtra(app As AppItem) As IDadosExtraTurmaService
            If IsProfissional(app) Then Return New DadosExtraTurmaProfissionalService
            Return New DadosExtraTurmaService
        End Function

    End Class
End Namespace
