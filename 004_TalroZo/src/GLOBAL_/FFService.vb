Namespace GLOBAL_
''' <summary>
''' The funding-source (FF) codes the payroll files its pay under. Callers ask for a code by its family
''' and by the year (for the 123 family also the month) of the pay, as ActivService does for the
''' activity codes; every year and month reads the family's own code. The text some callers pass after
''' the period ("") names no variant and is not used.
''' </summary>
Public Class FFService

    ''' <summary>General revenue not tied to co-financed projects.</summary>
    Public Shared Function GetFF_111(Ano As Integer, Optional Variante As String = "") As Integer
        Return 111
    End Function

    ''' <summary>General revenue tied to co-financed projects.</summary>
    Public Shared Function GetFF_123(Ano As Integer, Optional Mes As Integer = 0, Optional Variante As String = "") As Integer
        Return 123
    End Function

    ''' <summary>The co-financed family that follows 242 (the pay sheets group both under 242).</summary>
    Public Shared Function GetFF_243(Ano As Integer, Optional Variante As String = "") As Integer
        Return 243
    End Function

End Class
End Namespace
