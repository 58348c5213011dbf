Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>The teaching group code (GR) of the staff member with this NIF who is not deleted; "" when none.</summary>
        Public Function GetGrupoDocenciaPessoal(ByVal NIF As String) As String
            If String.IsNullOrWhiteSpace(NIF) Then Return ""
            Dim gr As Object = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Gr).From(DALPESSOAL.Pessoal.Schema) _
                .Where(DALPESSOAL.Pessoal.Columns.Cf).IsEqualTo(NIF.Trim()) _
                .And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
                .And(DALPESSOAL.Pessoal.Columns.Gr).IsNotNull() _
                .ExecuteScalar()
            If gr Is Nothing OrElse IsDBNull(gr) Then Return ""
            Return CStr(gr).Trim()
        End Function

    End Class
End Namespace
