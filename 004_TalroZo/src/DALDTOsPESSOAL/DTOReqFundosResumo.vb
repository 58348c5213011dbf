' Holds one summary line: a key, an Integer type code with its description, an FKFolhaCofre link,
' a Decimal amount, the entry date both as String and as DateTime, and the year and month it
' belongs to. The constructor copies all nine arguments into public auto-implemented properties.
Namespace DALDTOsPESSOAL
Public Class DTOReqFundosResumo

    Property _PKReqFundosResumo As Integer
    Property _TipoRegisto As Integer
    Property _DescricaoRegisto As String
    Property _FKFolhaCofre As Integer
    Property _ValorEntradaFC As Decimal
    Property _DataEntradaFC As String
    ''' <summary>
    ''' The String and DateTime forms are stored independently, so nothing keeps _DataEntradaFC and
    ''' _DataEntradaFC_Date in step.
    ''' </summary>
    Property _DataEntradaFC_Date As DateTime
    Property _AnoRequisicao As Integer
    Property _MesRequisicao As Integer

    Sub New(PKReqFundosResumo As Integer, TipoRegisto As Integer, DescricaoRegisto As String,
            FKFolhaCofre As Integer, ValorEntradaFC As Decimal, DataEntradaFC As String, DataEntradaFC_Date As DateTime, AnoRequisicao As Integer, MesRequisicao As Integer)
        Me._PKReqFundosResumo = PKReqFundosResumo
        Me._TipoRegisto = TipoRegisto
        Me._DescricaoRegisto = DescricaoRegisto
        Me._FKFolhaCofre = FKFolhaCofre
        Me._ValorEntradaFC = ValorEntradaFC
        Me._DataEntradaFC = DataEntradaFC
        Me._DataEntradaFC_Date = DataEntradaFC_Date
        Me._AnoRequisicao = AnoRequisicao
        Me._MesRequisicao = MesRequisicao

    End Sub

End Class
End Namespace
