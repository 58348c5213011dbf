Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' The staff with the given Activo state that are not deleted, ordered by name: Tipo 1 the
        ''' teachers (Docente "S"), 2 the other staff ("N"), any other value everyone; as
        ''' ExportacoesService.GetListaPessoal_ParaExp_NaoExp reads them.
        ''' </summary>
        Public Function DaListaPessoal(ByVal Activo As Boolean, ByVal Tipo As Integer) As List(Of DTOListaPessoal)
            Dim Q = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nome,
                                         DALPESSOAL.Pessoal.Columns.Docente, DALPESSOAL.Pessoal.Columns.Cf, DALPESSOAL.Pessoal.Columns.Email, DALPESSOAL.Pessoal.Columns.Activo,
                                         DALPESSOAL.Pessoal.Columns.ExportarParaIGEFE, DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName) _
                .From(DALPESSOAL.Pessoal.Schema) _
                .Where(DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(If(Activo, 1, 0)) _
                .And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0)
            If Tipo = 1 Then Q = Q.And(DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo("S")
            If Tipo = 2 Then Q = Q.And(DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo("N")

            Dim Lista As New List(Of DTOListaPessoal)
            For Each r As DataRow In Q.OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet().Tables(0).Rows
                Lista.Add(New DTOListaPessoal(r("Pk_Pessoal"), r("NumProc"), r("Nome"), Trim(r.Try(Of String)("Docente", "")),
                                              r.Try(Of String)("Cf", "0"), r.Try(Of String)("Email", ""), "", r.Try(Of Boolean)("Activo", False), r.Try(Of String)("EmailInstitucional", ""),
                                              r.Try(Of Boolean)("ExportarParaIGEFE", False)))
            Next
            Return Lista
        End Function

        ''' <summary>The name of the staff member (not deleted) with this NIF; "" when there is none.</summary>
        Public Function GetNomePessoalPeloNif(ByVal NIF As String) As String
            Dim N As Double
            If Not Double.TryParse(Trim(NIF), N) Then Return ""
            Dim T As DataTable = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Nome).From(DALPESSOAL.Pessoal.Schema) _
                .Where(DALPESSOAL.Pessoal.Columns.Cf).IsEqualTo(N) _
                .And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
                .ExecuteDataSet().Tables(0)
            If T.Rows.Count = 0 Then Return ""
            Return T.Rows(0).Try(Of String)("Nome", "")
        End Function

        ''' <summary>
        ''' The weekdays on which the staff member gets the meal allowance (PessoalDiasSemanaSubRefeicao), with its
        ''' multi-currency amount; with no row stored, key 0 and no day, as the record's edit log reads it.
        ''' </summary>
        Public Function GetDiasSemanaPessoalSubRefeicao(ByVal PKPessoal As Integer) As DTOPessoalDiasSemanaSubRef
            Dim R As New DALPESSOAL.PessoalDiasSemanaSubRefeicao(DALPESSOAL.PessoalDiasSemanaSubRefeicao.Columns.Fk_Pessoal, PKPessoal)
            If R.IsNew Then Return New DTOPessoalDiasSemanaSubRef(0, False, False, False, False, False, False, 0)
            Return New DTOPessoalDiasSemanaSubRef(R.Pk_PessoalDiasSemanaSubRefeicao, R.SegundaFeiraHasValue AndAlso R.SegundaFeira,
                                                  R.TercaFeiraHasValue AndAlso R.TercaFeira, R.QuartaFeiraHasValue AndAlso R.QuartaFeira,
                                                  R.QuintaFeiraHasValue AndAlso R.QuintaFeira, R.SextaFeiraHasValue AndAlso R.SextaFeira,
                                                  R.Recebe_MultiMoedaHasValue AndAlso R.Recebe_MultiMoeda,
                                                  If(R.Valor_MultiMoedaHasValue, R.Valor_MultiMoeda, 0))
        End Function

    End Class
End Namespace
