Imports InovarDal
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The school as the staff application keeps it (DALPESSOAL.Escola).</summary>
Partial Public Class DadosEscolaService

    ''' <summary>
    ''' The school's key, NIF, names and e-mail. The payroll references (CGA, Social Security, the
    ''' DGT bank file) are no columns of the school record as the data layer knows it: they come back
    ''' empty (0 for the CGA reference).
    ''' </summary>
    Public Function DaDadosEscola(ByVal IDEscola As Integer) As DTODadosEscolaInovarPessoal
        Dim E As New DALPESSOAL.Escola(IDEscola)
        Return New DTODadosEscolaInovarPessoal(IDEscola, If(E.Nif, ""), 0, "", "", "", "", "", "", "", "", "",
                                               If(E.NomeEscola, ""), If(E.NomeEscolaImpressao, ""), If(E.Email, ""))
    End Function

    ''' <summary>The school's NIF; "" when it has none.</summary>
    Public Function GetNIFEscola(ByVal IDEscola As Integer) As String
        Return If(New DALPESSOAL.Escola(IDEscola).Nif, "")
    End Function

End Class
End Namespace
