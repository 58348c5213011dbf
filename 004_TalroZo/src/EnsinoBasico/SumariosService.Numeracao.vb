Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' The number recorded for a lesson summary; 0 when the summary has none (or does not exist).
        ''' </summary>
        Public Function Get_NumeroSumario(ByVal pkSumario As Integer) As Integer
            Return DB.Select(ProfessorSumario.Columns.NumeroSumario).From(ProfessorSumario.Schema).
                Where(ProfessorSumario.Columns.Pk_ProfessorSumario).IsEqualTo(pkSumario).ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' The number of a joint lesson: the summaries that share the joint key carry one number, so
        ''' the highest recorded among them is returned (0 when none has one).
        ''' </summary>
        Public Function Get_NumeroSumarioConjunto(ByVal hashSumario As String) As Integer
            Return DB.Select("MAX(" & ProfessorSumario.Columns.NumeroSumario & ")").From(ProfessorSumario.Schema).
                Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(hashSumario).ExecuteScalar(Of Integer)()
        End Function

    End Class
End Namespace
