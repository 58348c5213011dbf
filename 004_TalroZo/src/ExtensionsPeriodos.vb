Partial Public Module TalroZoExtensions

    ''' <summary>
    ''' The term's name in words ("Primeiro Período", "Segundo Período Intercalar"); a term past the
    ''' fourth falls back to ToStringPeriodo.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToStringPeriodoExtenso(periodo As Integer, Optional intercalar As Boolean = False) As String
        Dim ordinais = {"Primeiro", "Segundo", "Terceiro", "Quarto"}
        If periodo < 1 OrElse periodo > ordinais.Length Then Return periodo.ToStringPeriodo(intercalar)
        Return (ordinais(periodo - 1) & " Período" & If(intercalar, " Intercalar", "")).Trim()
    End Function

    ''' <summary>The term's short name, as the moments' DesignacaoCurta gives it ("1º P", "2º P Int").</summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToStringPeriodoReduzido(periodo As Integer, Optional intercalar As Boolean = False) As String
        Return periodo & "º P" & If(intercalar, " Int", "")
    End Function

End Module
