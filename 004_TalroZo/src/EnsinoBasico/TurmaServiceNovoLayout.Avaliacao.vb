Imports InovarDal.DataStructRegular

Namespace EnsinoBasico
    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>
        ''' Gives a new class the evaluation settings of its school year: the three terms' start, end and interim
        ''' dates as the year (of school 1, as AnoLectivoService.Get_AnoLectivo reads it) has them; a date the year
        ''' leaves unset stays unset. Nothing is locked or published yet.
        ''' </summary>
        Public Sub CriaConfigTurmaAvaliacaoDefault(pkTurma As Integer, anoLectivo As Integer, user As String, ip As String)
            Dim ano = New InovarDal.DALIDENT.AnoLectivoCollection() _
                .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola, 1) _
                .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, anoLectivo).Load().FirstOrDefault()
            Dim config As New ConfigTurmaAvaliacao
            If ano IsNot Nothing Then
                Dim data = Function(d As Date, temValor As Boolean) If(temValor, d, ConfigTurmaAvaliacao.SemData)
                config.Inicio1P = data(ano.P1DataInicio, ano.P1DataInicioHasValue)
                config.Fim1P = data(ano.P1DataFim, ano.P1DataFimHasValue)
                config.Intercalar1P = data(ano.P1DataFimIntercalar, ano.P1DataFimIntercalarHasValue)
                config.Inicio2P = data(ano.P2DataInicio, ano.P2DataInicioHasValue)
                config.Fim2P = data(ano.P2DataFim, ano.P2DataFimHasValue)
                config.Intercalar2P = data(ano.P2DataFimIntercalar, ano.P2DataFimIntercalarHasValue)
                config.Inicio3P = data(ano.P3DataInicio, ano.P3DataInicioHasValue)
                config.Fim3P = data(ano.P3DataFim, ano.P3DataFimHasValue)
                config.Intercalar3P = data(ano.P3DataFimIntercalar, ano.P3DataFimIntercalarHasValue)
            End If
            Call New DadosExtraTurmaService().Set(Of ConfigTurmaAvaliacao)(pkTurma, config, user, ip)
        End Sub

    End Class
End Namespace
