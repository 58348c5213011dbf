Imports InovarDal
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The recovered service time as the staff record (PessoalServiceNew) reads it.</summary>
Partial Public Class ProgressaoCarreiraService

    ''' <summary>The recovered service time of the staff member, as the staff record keeps it.</summary>
    Public Function GetDTOPessoalTSProgressao(ByVal P As DALPESSOAL.Pessoal) As DTOPessoalTempoServRecuperacao
        Return (New PessoalServiceNew).GetPessoalTempoServRecupera(P.Pk_Pessoal)
    End Function

End Class
End Namespace
