Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' The joint-lessons key (SumarioAulasConjuntas) of a summary: "" when it has none or does not exist.
        ''' </summary>
        Public Shared Function GetKeyAulasConjuntas(idSumario As Integer) As String
            Return If(New DALENSINOBASICO.ProfessorSumario(idSumario).SumarioAulasConjuntas, "")
        End Function

    End Class
End Namespace
