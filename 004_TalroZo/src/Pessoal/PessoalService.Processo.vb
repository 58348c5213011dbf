Imports InovarDal

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' The highest process number given to a staff member; 0 when there is none.
        ''' </summary>
        Public Function DaUltimoNumeroProcesso() As Integer
            Return DALPESSOAL.DB.Select("MAX(" & DALPESSOAL.Pessoal.Columns.Numproc & ")").From(DALPESSOAL.Pessoal.Schema).ExecuteScalar(Of Integer)()
        End Function

    End Class
End Namespace
