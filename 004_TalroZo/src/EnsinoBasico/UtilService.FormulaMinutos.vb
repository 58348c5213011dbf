Namespace EnsinoBasico
    Partial Public Class UtilService

        ''' <summary>
        ''' The hours per lesson time of the class's school year in its own school
        ''' (ConstroiValorFormulaParaMinutosTempoLectivo of the class's school), or 0 for an unknown class.
        ''' </summary>
        Public Overloads Shared Function DaValorFormulaParaMinutosTempoLectivo(ByVal IDTurma As Integer) As Double
            Dim t As New InovarDal.DALENSINOBASICO.Turma(IDTurma)
            If t.IsNew Then Return 0
            Return DaValorFormulaParaMinutosTempoLectivo(IDTurma, ConstroiValorFormulaParaMinutosTempoLectivo(t.Fk_Escola), 0)
        End Function

    End Class
End Namespace
