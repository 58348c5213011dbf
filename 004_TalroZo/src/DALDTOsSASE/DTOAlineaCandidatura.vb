' Links a candidature to an alinea. It holds its own key, the alinea key in FK_Alinea and a
' description, each filled by the constructor.
Namespace DALDTOsSASE
Public Class DTOAlineaCandidatura

    Public Sub New(ByVal PKCandidaturaAlinea As Integer, ByVal FKAlinea As Integer, ByVal DescricaoAlinea As String)
        _PK_CandidaturaAlinea = PKCandidaturaAlinea
        _FK_Alinea = FKAlinea
        _Descricao_Alinea = DescricaoAlinea

    End Sub

    Property PK_CandidaturaAlinea As Integer
    Property FK_Alinea As Integer
    Property Descricao_Alinea As String

End Class
End Namespace
