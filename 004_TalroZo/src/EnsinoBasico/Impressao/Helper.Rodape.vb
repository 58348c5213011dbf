Namespace EnsinoBasico.Impressao

    ''' <summary>The management body that signs a sheet's footer: its kind (e.g. "Director") and the person's name.</summary>
    Public Class DadosRodapePauta
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String
    End Class

    Partial Public Class Helper

        ''' <summary>
        ''' The footer of a class's attendance sheet: the management body of the class's school and its holder's
        ''' name (the school record, BriteRix.DAL.Escola, as the other prints read it; the school group's, record 1,
        ''' when the class's school names none).
        ''' </summary>
        Public Shared Function GetFooterDataPautaFrequencia(idTurma As Integer) As DadosRodapePauta
            Dim turma As New InovarDal.DALENSINOBASICO.Turma(idTurma)
            Dim escola As New BriteRix.DAL.Escola(If(turma.IsNew OrElse turma.Fk_Escola = 0, 1, turma.Fk_Escola))
            If escola.IsNew OrElse String.IsNullOrWhiteSpace(escola.NomeOrgaoGestao) Then escola = New BriteRix.DAL.Escola(1)
            Dim orgao As New BriteRix.DAL.OrgaoGestao(escola.Fk_OrgaoGestao)
            Return New DadosRodapePauta With {
                .OrgaoGestao = If(orgao.IsNew, "", orgao.Descricao),
                .NomeOrgaoGestao = If(escola.NomeOrgaoGestao, "")}
        End Function

    End Class
End Namespace
