Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>
        ''' Whether the class is financed (POPH): the kind it is given in its extra data (ConfigTipologiaTurma).
        ''' </summary>
        Public Shared Function CheckTurmaFinanciadaPOPH(pkTurma As Integer) As Boolean
            Dim config = New DadosExtraTurmaService().Get(Of DataStructRegular.ConfigTipologiaTurma)(pkTurma)
            Return config IsNot Nothing AndAlso config.TurmaFinanciada
        End Function

        ''' <summary>
        ''' Whether the class is of secondary education.
        ''' </summary>
        Public Function VerificaTurmaSecundario(pkTurma As Integer) As Boolean
            Dim niveis = VerificaAnoTurmaPelaTurma(pkTurma)
            Return niveis.ContainsKey(NivelEnsino.Secundario) AndAlso niveis(NivelEnsino.Secundario)
        End Function

        ''' <summary>
        ''' The e-mail of the class director; "" when the class has none.
        ''' </summary>
        Public Function DaEmailDirectorTurma(pkTurma As Integer) As String
            Dim turma As New DALENSINOBASICO.Turma(pkTurma)
            If turma.Fk_ProfessorDirectorTurma <= 0 Then Return ""
            Return If(New DALIDENT.Professor(turma.Fk_ProfessorDirectorTurma).Email, "")
        End Function

    End Class
End Namespace
