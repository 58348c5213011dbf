Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' The active or inactive (Ativo) staff who are not deleted, by name: TipoDocente 1 only teachers (Docente 'S'),
        ''' 2 only non-teaching staff ('N'), any other value both.
        ''' </summary>
        Public Function DaListaPessoal(ByVal Ativo As Boolean, ByVal TipoDocente As Integer) As List(Of DTOListaPessoal)
            Dim q As SubSonic.SqlQuery = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.Docente, DALPESSOAL.Pessoal.Columns.Cf,
                                                              DALPESSOAL.Pessoal.Columns.Email, DALPESSOAL.Pessoal.Columns.Activo, DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName) _
                .From(DALPESSOAL.Pessoal.Schema) _
                .Where(DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Ativo, 1, 0)) _
                .And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0)
            If TipoDocente = 1 Then q = q.And(DALPESSOAL.Pessoal.Columns.Docente).Like("S")
            If TipoDocente = 2 Then q = q.And(DALPESSOAL.Pessoal.Columns.Docente).Like("N")

            Dim lista As New List(Of DTOListaPessoal)
            For Each dr As DataRow In q.OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet().Tables(0).Rows
                lista.Add(New DTOListaPessoal(DataRows.Try(Of Integer)(dr, "Pk_Pessoal", 0), DataRows.Try(Of Integer)(dr, "NumProc", 0), DataRows.Try(Of String)(dr, "Nome", ""),
                                              Trim(DataRows.Try(Of String)(dr, "Docente", "")), DataRows.Try(Of String)(dr, "CF", ""), DataRows.Try(Of String)(dr, "Email", ""), "",
                                              DataRows.Try(Of Boolean)(dr, "Activo", False), DataRows.Try(Of String)(dr, "EmailInstitucional", ""), False))
            Next
            Return lista
        End Function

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
