''' <summary>GetMax for lists of Double (the hours of EB175), as TalroZoExtensions.GetMax does for Integer.</summary>
Module TalroZoExtensionsDoubles

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMax(source As IEnumerable(Of Double), Optional ifCant As Double = 0) As Double
        Return If((source Is Nothing OrElse source.Count() = 0), ifCant, source.Max())
    End Function

End Module
