Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The payroll deductions (Descontos) by their kind (Descontos.TipoDesconto, as
''' DTOVencimentoDesconto.eTipoDesconto names them), and the member numbers people hold in them.
''' </summary>
Public Class DescontosService

    ''' <summary>The first deduction of the kind, in the deductions' order; 0 when there is none.</summary>
    Public Function GetIDDescontoPeloTipo(ByVal TipoDesconto As Integer) As Integer
        Dim S As String = "SELECT TOP 1 " & Desconto.Columns.Pk_Desconto & " FROM " & Tables.Desconto & " WHERE (" & Desconto.Columns.TipoDesconto & " = @Tipo) ORDER BY " &
                          Desconto.Columns.Ordem & ", " & Desconto.Columns.Pk_Desconto
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("Tipo", TipoDesconto))
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(Desconto.Columns.Pk_Desconto, 0)
    End Function

    ''' <summary>The Social Security deduction.</summary>
    Public Function DaIDDescontoSS() As Integer
        Return GetIDDescontoPeloTipo(DTOVencimentoDesconto.eTipoDesconto.SeguracaSocial)
    End Function

    ''' <summary>The second ADSE deduction (the kind the ADSE maps join to the first when asked to).</summary>
    Public Function DaIDDescontoADSEF() As Integer
        Return GetIDDescontoPeloTipo(DTOVencimentoDesconto.eTipoDesconto.ADSE_AP)
    End Function

    ''' <summary>The member number (NumBeneficiario) the person holds in a deduction of the kind; "" when none.</summary>
    Public Shared Function DaNumeroDescontoPessoal(ByVal IDPessoal As Integer, ByVal TipoDesconto As Integer) As String
        Dim S As String = "SELECT TOP 1 " & PessoalDesconto.NumBeneficiarioColumn.QualifiedName & " FROM " & Tables.PessoalDesconto & " INNER JOIN " & Tables.Desconto &
                          " ON " & PessoalDesconto.Fk_DescontoColumn.QualifiedName & " = " & Desconto.Pk_DescontoColumn.QualifiedName &
                          " WHERE (" & PessoalDesconto.Fk_PessoalColumn.QualifiedName & " = @IDPessoal) AND (" & Desconto.TipoDescontoColumn.QualifiedName & " = @Tipo)"
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("IDPessoal", IDPessoal), SQL.Parameter("Tipo", TipoDesconto))
        If T.Rows.Count = 0 Then Return ""
        Return T.Rows(0).Try(PessoalDesconto.Columns.NumBeneficiario, "")
    End Function

End Class
End Namespace
