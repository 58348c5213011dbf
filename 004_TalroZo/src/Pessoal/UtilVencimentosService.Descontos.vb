Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace Pessoal
''' <summary>The deductions of a person as the staff record (PessoalService) lists them.</summary>
Partial Public Class UtilVencimentosService

    ''' <summary>One deduction of the person, as the staff record lists it (by its PessoalDescontos key, or else by the deduction).</summary>
    Public Shared Function GetDadosDescontoFuncionario(ByVal FKPessoal As Integer, ByVal FKDesconto As Integer, ByVal PKPessoalDesconto As Integer, ByVal FKVencimento As Integer) As DTOPessoalDescontos
        Dim Lista As List(Of DTOPessoalDescontos) = (New PessoalService).DaListaPessoalDescontos(FKPessoal, True)
        Dim D As DTOPessoalDescontos = Lista.FirstOrDefault(Function(x) x.PK_PessoalDesconto = PKPessoalDesconto AndAlso PKPessoalDesconto <> 0)
        Return If(D, Lista.FirstOrDefault(Function(x) x.FK_Desconto = FKDesconto))
    End Function

End Class
End Namespace
