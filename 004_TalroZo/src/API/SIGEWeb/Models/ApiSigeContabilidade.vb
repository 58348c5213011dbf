' Two logic-free data holders: a revenue family with ID, code, name and Decimal total, and a pair
' of meal and fine totals.
Namespace API.SIGEWeb.Models

    Public Class SigeContabilidadeFamiliaReceita

        Public Property ID As Long
        Public Property Codigo As String
        Public Property Nome As String
        Public Property Total As Decimal

    End Class

    Public Class SigeContabilidadeRefeicaoTotal

        Public Property TotalRefeicoes As Decimal
        Public Property TotalMultas As Decimal

    End Class

End Namespace
