Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports ServiceStack.OrmLite

Namespace DL54

    Partial Public Class DL54_Service

        ''' <summary>The kinds (DL54_Responsavel.IdTipo) of the people responsible in a process.</summary>
        Friend Const TipoResponsavelMedidas As Integer = 1
        ''' <summary>
        ''' Both kind constants are passed to ConvertResponsaveisToDTO over the same
        ''' responsible-people rows, so one query yields the two lists.
        ''' </summary>
        Friend Const TipoResponsavelPIT As Integer = 2

        ''' <summary>
        ''' The whole process as stored: its flags and texts, every measure of the school year (with what
        ''' the process proposed or decided of each), the questionnaire answers, the people responsible
        ''' and the work placements.
        ''' </summary>
        Private Shared Function BuildProcessoCompleto(db As IDbConnection, sinalizacao As DL54_Sinalizacao, processoDb As IdentOrmModel.DL54_Processo) As DL54_ProcessoCompleto
            ' processoDb must not be Nothing; its Id keys every query below.
            Dim idProcesso = processoDb.Id
            ' The sinalizacao is kept as given. DL54_QuestionarioService takes the school year
            ' from it, so a Nothing here makes the forms use year 0.
            Dim p As New DL54_ProcessoCompleto With {
                .Id = idProcesso, .Ativo = processoDb.Ativo, .Sinalizacao = sinalizacao,
                .TemNSE = processoDb.NSE, .TemRTP = processoDb.RTP, .TemPEI = processoDb.PEI, .TemPIT = processoDb.PIT,
                .Homologacao = processoDb.Homologacao, .RTPAprovadoPorEE = processoDb.RTPAprovadoPorEE,
                .RTPAprovadoPorEEData = processoDb.RTPAprovadoPorEEData, .RTP_ReduzTurma = processoDb.RTP_ReduzTurma,
                .Fundamentacao = processoDb.Fundamentacao, .IneficienciaMedidas = processoDb.IneficienciaMedidas,
                .EstrategiasDificuldades = processoDb.EstrategiasDificuldades}

            ' The measures are read by the school year, not by process, so every measure of the
            ' year is listed. medidasDoAluno holds only what this process proposed or decided.
            Dim medidas = db.Select(Of IdentOrmModel.DL54_Medida)(Function(x) x.AnoLetivo = processoDb.AnoLetivo)
            Dim medidasDoAluno = db.Select(Of IdentOrmModel.DL54_ProcessoMedidas)(Function(x) x.IdProcesso = idProcesso)
            p.Medidas = BuildMedidasProcesso(idProcesso, medidas, medidasDoAluno)
            ' This runs after p.Medidas is set because it reads that list.
            p.EstadoMedidas = VerificaEstadoProcessoMedidas(processoDb.AnoLetivo, p.Medidas)

            ' The people are read once and the same rows are passed twice, once per kind.
            Dim responsaveis = db.Select(Of IdentOrmModel.DL54_Responsavel)(Function(x) x.IdProcesso = idProcesso)
            p.ResponsaveisImplementacaoMedidas = ConvertResponsaveisToDTO(responsaveis, TipoResponsavelMedidas)
            p.ResponsaveisPIT = ConvertResponsaveisToDTO(responsaveis, TipoResponsavelPIT)
            p.Estagios = ConvertEstagiosToDTO(db.Select(Of IdentOrmModel.DL54_Estagio)(Function(x) x.IdProcesso = idProcesso))

            ' All answer rows of the process are read once. FirstOrDefault keeps the first row of
            ' each Tipo, so a type with no row leaves its property Nothing.
            Dim respostas = db.Select(Of DL54_QuestionarioRespostas)(Function(x) x.IdProcesso = idProcesso)
            p.RTP = respostas.FirstOrDefault(Function(x) x.Tipo = DL54_TipoQuestionario.RTP)
            p.PEI = respostas.FirstOrDefault(Function(x) x.Tipo = DL54_TipoQuestionario.PEI)
            p.PIT = respostas.FirstOrDefault(Function(x) x.Tipo = DL54_TipoQuestionario.PIT)
            Return p
        End Function

        ''' <summary>
        ''' The referrals of the year that the teacher made or that concern the given students.
        ''' </summary>
        Private Shared Function GetSinalizacoesFromDB(anoLetivo As Integer, idProfessor As Integer, idsAlunos As List(Of Integer)) As List(Of IdentOrmModel.DL54_Sinalizacao)
            ' A Nothing or empty list falls back to the teacher-only filter, so Contains never
            ' runs on Nothing.
            If idsAlunos Is Nothing OrElse idsAlunos.Count = 0 Then
                Return IdentDataConnection.Select(Of IdentOrmModel.DL54_Sinalizacao)(Function(x) x.AnoLetivo = anoLetivo AndAlso x.IdProfessor = idProfessor)
            End If
            ' Either condition is enough, so a referral the teacher made about a student outside
            ' idsAlunos is still returned.
            Return IdentDataConnection.Select(Of IdentOrmModel.DL54_Sinalizacao)(Function(x) x.AnoLetivo = anoLetivo AndAlso (x.IdProfessor = idProfessor OrElse idsAlunos.Contains(x.IdAluno)))
        End Function

    End Class

End Namespace
