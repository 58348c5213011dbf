Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' The key of the staff member (not deleted) with this NIF and, when Nome is not empty, this name; 0 when
        ''' there is none (a NIF that is not a number finds none).
        ''' </summary>
        Public Function GetPKPessoalPeloNIF(ByVal NIF As String, ByVal Nome As String) As Integer
            Dim N As Double
            If Not Double.TryParse(Trim(NIF), N) Then Return 0
            Dim Q = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal).From(DALPESSOAL.Pessoal.Schema) _
                .Where(DALPESSOAL.Pessoal.Columns.Cf).IsEqualTo(N) _
                .And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0)
            If Not String.IsNullOrWhiteSpace(Nome) Then Q = Q.And(DALPESSOAL.Pessoal.Columns.Nome).IsEqualTo(Nome)
            Dim T As DataTable = Q.ExecuteDataSet().Tables(0)
            If T.Rows.Count = 0 Then Return 0
            Return T.Rows(0).Try(Of Integer)(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, 0)
        End Function

    End Class
End Namespace
