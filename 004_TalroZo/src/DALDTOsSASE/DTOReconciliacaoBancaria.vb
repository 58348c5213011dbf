' Holds a bank reconciliation header: key, month, economic year and school key. The constructor
' takes the school key last, after the year.
Namespace DALDTOsSASE
Public Class DTOReconciliacaoBancaria

    Public Sub New(ByVal idReconcialicaoBancaria As Integer, ByVal mes As Integer, ByVal anoEconomico As Integer, ByVal idEscola As Integer)
        _PK_ReconciliacaoBancaria = idReconcialicaoBancaria
        _Mes = mes
        _AnoEconomico = anoEconomico
        _FK_Escola = idEscola
    End Sub

    Property PK_ReconciliacaoBancaria As Integer
    Property Mes As Integer
    Property FK_Escola As Integer
    Property AnoEconomico As Integer

End Class
End Namespace
