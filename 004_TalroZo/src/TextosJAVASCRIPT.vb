''' <summary>
''' The worker's Social Security rates (fractions) the screens and the Social Security file single out as fixed
''' rates (Social Security Contributions Code, Law 110/2009): 11% for the general regime, for public-service
''' workers in it and for the State's; none for CGA subscribers, whose Social Security the employer alone pays.
''' </summary>
Public NotInheritable Class TextosJAVASCRIPT
    Public Const PercSegurancaSocialEstado As Double = 0.11
    Public Const PercSegurancaSocialRegimeGeralTrabalhadoresEstado As Double = 0.11
    Public Const PercSegurancaSocialCGA As Double = 0
    Public Const PercSegurancaSocialRegimeGeralTrabalhadores As Double = 0.11
End Class

''' <summary>Rates written as the files' lines hold them.</summary>
Public Module TaxasExtensoes
    ''' <summary>A rate kept as a fraction written as the percentage the lines hold (0.11 gives "11", 0.034 gives "3.4" in the current culture).</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DoubleParaPercentString(ByVal Taxa As Double) As String
        Return CStr(Math.Round(Taxa * 100, 2))
    End Function
End Module
