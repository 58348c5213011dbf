Namespace DALDTOs
''' <summary>
''' One entry of a MISI staff export's log (DTOExpPessoalMISI.Exportacao_LOG); no caller reads its
''' fields.
''' </summary>
Public Class DTOExpPessoalMISILOG

End Class

''' <summary>
''' The funds requested for one month of a MISI staff export (DTOExpPessoalMISI.Requisicao_Fundos); no
''' caller reads its fields.
''' </summary>
Public Class DTOExpPessoalMISIReqFundosGeral

End Class

End Namespace
